' A Windows Forms user control that lists stocks with PE figures in a custom-drawn grid on
' PictureBox1. A single asynchronous request fills the list, and pushed text messages then keep it
' current. LoadControl builds the toolbar choices, the header row and thirty data rows, applies
' colours and fonts, and then calls GetWebService. ws_ReturnValueCompleted parses the reply into
' dictSymbols, and each clsSymbol writes its own row; DataIn later updates those same objects from
' "LE" messages. The flag bIsGetWs gates requests, DataIn and mouse handling, and bLoaded decides
' whether a property setter repaints at once or only stores its value for LoadControl to use.
' Toolbar choices are reported to the host through ItemChange, and every caught exception is
' reported through SendErrorMsg.
Imports TorneRel.Libraries.StockGridView
Imports TorneRel.Libraries.WebService.wsRef
Imports System.Math
Imports System.Drawing.Graphics
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.EncryptCharacter

Public Class wcTop30PE

    ''' <summary>
    ''' Host-facing events. StartGetWs, EnableLoading, Disableloading and LoadComplete bracket each
    ''' request. Drag, OpenWith and DoubleClickColumn carry the upper-cased text found after the
    ''' first dot of a grid cell in the Symbol column.
    ''' </summary>
    Public Event Drag(ByVal Symbol As String, ByVal Color As Color)
    Public Event Activated()
    Public Event ItemChange(ByVal SymbolType As enumSymbolType, ByVal Industry As String, ByVal Sector As String, ByVal SortType As enumSortType, ByVal AvgVal5 As Double)
    Public Event DoubleClickColumn(ByVal Symbol As String, ByVal Row As Integer, ByVal Col As Integer)
    Public Event SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String)
    Public Event StartGetWs(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event LoadComplete(ByVal Symbol As String, ByVal TypeSymbol As String)
    Public Event OpenWith(ByVal Symbol As String)
    Public Event MouseOverColumn(ByVal strColumn As String)
    Public Event MouseLeaveColumn(ByVal bTooltimActive As Boolean)
    Public Event EnableLoading()
    Public Event Disableloading()

#Region "Inheritance Property Interface"

    ''' <summary>
    ''' One parser instance, reused by DataIn for every incoming message.
    ''' </summary>
    Private oMsg As New Message
    ''' <summary>
    ''' Set to True only at the very end of LoadControl. Until then, setters just store their
    ''' values, and DrawHeadTable and LoadControl are still allowed to run.
    ''' </summary>
    Private bLoaded As Boolean
    Public WithEvents oGridList As New StockGridList
    ''' <summary>
    ''' Parallel with arrColWidth and indexed by grid column. Index 0 is a placeholder that no loop
    ''' adds. Columns 1 to 7 run from Symbol to PE, and index 7 (PE) is the column that carries the
    ''' sort header colour and the sort polygon.
    ''' </summary>
    Private arrColName() As String = {"Blank", "Symbol", "Last", "Chg", "AccVol", "AccVal(K฿)", "AvgVal5(K฿)", "PE"}
    ''' <summary>
    ''' Width of each column as a percent of the picture box width. Entries 1 to 7 add up to 100;
    ''' for example, Symbol gets 14 percent and Chg gets 8.
    ''' </summary>
    Private arrColWidth() As Double = {0, 14, 14, 8, 18, 18, 16, 12}
    ''' <summary>
    ''' Graphics for PictureBox1's handle. GetDC rebuilds it before each single-cell draw and after
    ''' a resize, and SetMinColWidth measures its sample strings with it, so GetDC must run before
    ''' SetMinColWidth.
    ''' </summary>
    Private gDC As Graphics
    Private WithEvents ws As New Service
    ''' <summary>
    ''' Eight slots, one per column index. SetMinColWidth fills slots 1 to 7 from the sample strings
    ''' in arrTextColWidth, and ResizePictureBox uses them as lower bounds.
    ''' </summary>
    Private arrMinColWidth(7) As Double
    Private arrTextColWidth(7) As String
    ''' <summary>
    ''' True while no request is pending. GetWebService clears it and ws_ReturnValueCompleted sets
    ''' it back. While it is False, DataIn, both mouse-click handlers and new requests do nothing,
    ''' and SetCanUseControl disables the toolbar.
    ''' </summary>
    Private bIsGetWs As Boolean = True
    ''' <summary>
    ''' Symbols from the latest reply, keyed by their decoded symbol text. The dictionary is cleared
    ''' at the start of each request, and DataIn updates only symbols found here.
    ''' </summary>
    Private dictSymbols As New Dictionary(Of String, clsSymbol)
    Private strUserId As String
    Private strFeatureId As String
    Private dblGetPermission As Double

#End Region

#Region "Non_Inheritance Property Interface"

    'Properties Interface
    Private m_KeyAuth As String
    Private m_Url As String

    'These Properties can be changed by Parent Window
    Private m_BgColor As Color
    Private m_GridColor As Color
    Private m_FontName As String
    Private m_FontSize As Integer
    Private m_HeaderBgColor As Color
    Private m_FontHeaderColor As Color
    Private m_SortHeaderBgColor As Color
    Private m_CeilingColor As Color
    Private m_FloorColor As Color
    Private m_ValueColor As Color
    Private m_NoChgColor As Color
    Private m_UpColor As Color
    Private m_DownColor As Color
    Private oSortType As enumSortType
    ''' <summary>
    ''' TypeAll is the starting filter, and it matches the first combo item "ALL" that
    ''' InitialSymbolType selects when no positive type is set.
    ''' </summary>
    Private oSymbolType As enumSymbolType = enumSymbolType.TypeAll
    Private strListOfSector As String
    Private strListOfIndustry As String
    Private strSector As String
    Private strIndustry As String
    Private dblAvgVal5 As Double
    Private m_VolumeColor As Color
    Private bDisplayVolume As Boolean = True
    Private bFlash As Boolean
    Private m_FlashColor As Color
    Private eDisplayAdavanceMode As enumPermission = enumPermission.Visible
    Private m_TextBoxBgColor As Color
    Private m_TextBoxForeColor As Color
    Private m_ToolStripBgColor As Color
    Private m_ToolStripForeColor As Color
    Private m_ComboBoxBgColor As Color
    Private m_ComboBoxForeColor As Color

#End Region

#Region "Property"

    ''' <summary>
    ''' The six toolbar colour properties behave alike. A changed value is always stored, but after
    ''' load it is pushed out by repainting the whole toolbar through SetToolStripBgColor; before
    ''' load, LoadControl applies it.
    ''' </summary>
    Public Property ComboBoxForeColor() As Color
        Get
            Return m_ComboBoxForeColor
        End Get
        Set(ByVal value As Color)
            If m_ComboBoxForeColor <> value Then
                m_ComboBoxForeColor = value
                If bLoaded Then

                    SetToolStripBgColor()

                End If
            End If
        End Set
    End Property

    Public Property ComboBoxBgColor() As Color
        Get
            Return m_ComboBoxBgColor
        End Get
        Set(ByVal value As Color)
            If m_ComboBoxBgColor <> value Then
                m_ComboBoxBgColor = value
                If bLoaded Then

                    SetToolStripBgColor()

                End If
            End If
        End Set
    End Property

    Public Property ToolStripForeColor() As Color
        Get
            Return m_ToolStripForeColor
        End Get
        Set(ByVal value As Color)
            If m_ToolStripForeColor <> value Then
                m_ToolStripForeColor = value
                If bLoaded Then

                    SetToolStripBgColor()

                End If
            End If
        End Set
    End Property

    Public Property ToolStripBgColor() As Color
        Get
            Return m_ToolStripBgColor
        End Get
        Set(ByVal value As Color)
            If m_ToolStripBgColor <> value Then
                m_ToolStripBgColor = value
                If bLoaded Then

                    SetToolStripBgColor()

                End If
            End If
        End Set
    End Property

    Public Property TextBoxBgColor() As Color
        Get
            Return m_TextBoxBgColor
        End Get
        Set(ByVal value As Color)
            If m_TextBoxBgColor <> value Then
                m_TextBoxBgColor = value
                If bLoaded Then

                    SetToolStripBgColor()

                End If
            End If
        End Set
    End Property

    Public Property TextBoxForeColor() As Color
        Get
            Return m_TextBoxForeColor
        End Get
        Set(ByVal value As Color)
            If m_TextBoxForeColor <> value Then
                m_TextBoxForeColor = value
                If bLoaded Then

                    SetToolStripBgColor()

                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Inclusive upper bound that IsValidFormData checks and SetDefaultAvgVal5 clamps to. The
    ''' default is 1000 * 1000, which is 1,000,000.
    ''' </summary>
    Private dblMaxAvgVal5 As Double = 1000 * 1000
    Public Property MaxAvgVal5() As Double
        Get
            Return dblMaxAvgVal5
        End Get
        Set(ByVal value As Double)
            If dblMaxAvgVal5 <> value Then
                dblMaxAvgVal5 = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Substituted whenever AvgVal5 reads as 0, and forced by RestorePermission in the Disable and
    ''' Visible modes.
    ''' </summary>
    Private dblDefaultAvgVal5 As Double = 10
    Public Property DefaultAvgVal5() As Double
        Get
            Return dblDefaultAvgVal5
        End Get
        Set(ByVal value As Double)
            If dblDefaultAvgVal5 <> value Then
                dblDefaultAvgVal5 = value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Read by RestorePermission during load and by SetCanUseControl. A change does not update the
    ''' toolbar by itself; the new mode takes effect at the next request or the next reply.
    ''' </summary>
    Public Property DisplayAdvanceMode() As enumPermission
        Get
            Return eDisplayAdavanceMode
        End Get
        Set(ByVal Value As enumPermission)
            If eDisplayAdavanceMode <> Value Then
                eDisplayAdavanceMode = Value

            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike most setters here, this one applies at once whether or not the control is loaded,
    ''' because oGridList is created together with the control.
    ''' </summary>
    Public Property FlashColor() As Color
        Get

            Return m_FlashColor

        End Get
        Set(ByVal value As Color)

            If m_FlashColor <> value Then
                m_FlashColor = value
                SetFlashColor()

            End If

        End Set
    End Property

    ''' <summary>
    ''' Read by DataIn. When True, a row's column 2 (Last) flashes whenever a pushed price differs
    ''' from the Last value held before the update.
    ''' </summary>
    Public Property Flash() As Boolean
        Get
            Return bFlash
        End Get
        Set(ByVal Value As Boolean)
            If bFlash <> Value Then
                bFlash = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, a change makes every current symbol redraw its row through SetDisplayVolume.
    ''' </summary>
    Public Property DisplayVolume() As Boolean
        Get
            Return bDisplayVolume
        End Get
        Set(ByVal Value As Boolean)
            If bDisplayVolume <> Value Then
                bDisplayVolume = Value
                If bLoaded Then
                    SetDisplayVolume()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal Value As Color)
            If m_VolumeColor <> Value Then
                m_VolumeColor = Value
                If bLoaded Then
                    SetVolumeColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' DownColor, UpColor and NoChgColor are the colours that GetCompareColor returns. After load,
    ''' changing any of them, or CeilingColor or FloorColor, makes all symbols redraw through
    ''' SetFontColor.
    ''' </summary>
    Public Property DownColor() As Color
        Get
            Return m_DownColor
        End Get
        Set(ByVal Value As Color)
            If m_DownColor <> Value Then
                m_DownColor = Value
                If bLoaded Then
                    SetFontColor()

                End If
            End If
        End Set
    End Property

    Public Property UpColor() As Color
        Get
            Return m_UpColor
        End Get
        Set(ByVal Value As Color)
            If m_UpColor <> Value Then
                m_UpColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property NoChgColor() As Color
        Get
            Return m_NoChgColor
        End Get
        Set(ByVal Value As Color)
            If m_NoChgColor <> Value Then
                m_NoChgColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter passes the value through Format with two decimals, so callers read it rounded;
    ''' for example, 10.456 reads back as 10.46 and 0.004 reads as 0. The setter updates the toolbar
    ''' box only after load.
    ''' </summary>
    Public Property AvgVal5() As Double
        Get
            Return Format(dblAvgVal5, "#,##0.00")
        End Get
        Set(ByVal value As Double)
            If dblAvgVal5 <> value Then
                dblAvgVal5 = value
                If bLoaded Then
                    tstxtAvgVal5.Text = Format(dblAvgVal5, "#,##0.00")
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raw list in the form "name;no|name;no". Only InitialSector reads it, and InitialSector runs
    ''' only from LoadControl.
    ''' </summary>
    Public Property ListOfSector() As String
        Get
            Return strListOfSector
        End Get
        Set(ByVal Value As String)
            If strListOfSector <> Value Then
                strListOfSector = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same format as ListOfSector. Only InitialIndustry reads it, during LoadControl.
    ''' </summary>
    Public Property ListOfIndustry() As String
        Get
            Return strListOfIndustry
        End Get
        Set(ByVal Value As String)
            If strListOfIndustry <> Value Then
                strListOfIndustry = Value
            End If
        End Set
    End Property

    Public ReadOnly Property PictureBox() As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    ''' <summary>
    ''' After load, a change re-runs SetSymbolType so that only the combo matching the type
    ''' (Industry or Sector) is shown.
    ''' </summary>
    Public Property SymbolType() As enumSymbolType
        Get
            Return oSymbolType
        End Get
        Set(ByVal Value As enumSymbolType)
            If oSymbolType <> Value Then
                oSymbolType = Value
                If bLoaded Then
                    SetSymbolType()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stored here. It reaches the grid's sort polygon through SetSortType and is sent as an
    ''' integer in the next request.
    ''' </summary>
    Public Property SortType() As enumSortType
        Get
            Return oSortType
        End Get
        Set(ByVal Value As enumSortType)
            If oSortType <> Value Then
                oSortType = Value
            End If
        End Set
    End Property

    Public Property ValueColor() As Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal Value As Color)
            If m_ValueColor <> Value Then
                m_ValueColor = Value
                If bLoaded Then
                    SetValueColor()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor() As Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal Value As Color)
            If m_CeilingColor <> Value Then
                m_CeilingColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property FloorColor() As Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal Value As Color)
            If m_FloorColor <> Value Then
                m_FloorColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property HeaderBgColor() As Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal Value As Color)
            If m_HeaderBgColor <> Value Then
                m_HeaderBgColor = Value
                If bLoaded Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    Public Property FontHeaderColor() As Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal Value As Color)
            If m_FontHeaderColor <> Value Then
                m_FontHeaderColor = Value
                If bLoaded Then
                    SetFontHeaderColor()
                End If
            End If
        End Set
    End Property

    Public Property SortHeaderBgColor() As Color
        Get
            Return m_SortHeaderBgColor
        End Get
        Set(ByVal Value As Color)
            If m_SortHeaderBgColor <> Value Then
                m_SortHeaderBgColor = Value
                If bLoaded Then
                    SetSortHeaderBgColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Forwarded straight to ws.Url, so the next request uses the new address.
    ''' </summary>
    Public Property Url() As String
        Get
            Return m_Url
        End Get
        Set(ByVal value As String)
            If m_Url <> value Then
                m_Url = value
                ws.Url = m_Url

            End If
        End Set
    End Property

    ''' <summary>
    ''' Sent as the first argument of every ReturnValueAsync call.
    ''' </summary>
    Public Property KeyAuth() As String
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal value As String)
            If m_KeyAuth <> value Then
                m_KeyAuth = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, the steps run in order: apply the font to the grid, reset the sample strings,
    ''' re-measure the minimum widths, recompute the column widths, then repaint. ResizePictureBox
    ''' reads arrMinColWidth, so the measuring step must come before it. FontSize uses the same
    ''' chain.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal Value As String)
            If m_FontName <> Value Then
                m_FontName = Value

                If bLoaded Then
                    SetFont()
                    SetTextColWidth()
                    SetMinColWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()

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
                If bLoaded Then
                    SetFont()
                    SetTextColWidth()
                    SetMinColWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()

                End If
            End If
        End Set
    End Property

    Public Property Sector() As String
        Get
            Return strSector
        End Get
        Set(ByVal Value As String)
            If strSector <> Value Then
                strSector = Value
            End If
        End Set
    End Property

    Public Property Industry() As String
        Get
            Return strIndustry
        End Get
        Set(ByVal Value As String)
            If strIndustry <> Value Then
                strIndustry = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' After load, a change also turns the grid border on and repaints the whole picture box.
    ''' </summary>
    Public Property GridColor() As Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal Value As Color)
            If m_GridColor <> Value Then
                m_GridColor = Value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()

                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored without a change check. After load, SetToolStripRenderMode also switches the AvgVal5
    ''' box border style to suit the new mode.
    ''' </summary>
    Private oToolStripRenderMode As System.Windows.Forms.ToolStripRenderMode
    Public Property ToolStripRenderMode() As System.Windows.Forms.ToolStripRenderMode
        Get

            Return oToolStripRenderMode

        End Get
        Set(ByVal Value As System.Windows.Forms.ToolStripRenderMode)

            oToolStripRenderMode = Value
            If bLoaded Then
                SetToolStripRenderMode()
            End If

        End Set
    End Property

    ''' <summary>
    ''' After load, the new colour is applied to the grid, to the picture box and to each row's Last
    ''' cell background, then the whole box repaints.
    ''' </summary>
    Public Property BgColor() As Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal Value As Color)
            If m_BgColor <> Value Then
                m_BgColor = Value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()

                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Write-only pass-through to ws.Proxy. Nothing is kept locally, so the value must be set again
    ''' whenever it needs to change.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As System.Net.WebProxy
        Set(ByVal value As System.Net.WebProxy)

            ws.Proxy = value

        End Set
    End Property

    ''' <summary>
    ''' This setter and the three after it copy the value straight to ws only when ws exists. None
    ''' of them stores a copy, so it makes no difference whether they are set before or after load.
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

    Public WriteOnly Property SetMyHttpVersion() As Version
        Set(ByVal value As Version)
            If Not ws Is Nothing Then
                ws.MyHttpVersion = value

            End If
        End Set
    End Property

#End Region

#Region "Private Sub/Function"

    ''' <summary>
    ''' Flat renderers get a single-line border on the AvgVal5 box, and any other render mode gets a
    ''' 3D border.
    ''' </summary>
    Private Sub SetToolStripRenderMode()
        Try
            tsTopMenu.RenderMode = oToolStripRenderMode
            If (tsTopMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode) OrElse (tsTopMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional) Then

                tstxtAvgVal5.BorderStyle = BorderStyle.FixedSingle

            Else
                tstxtAvgVal5.BorderStyle = BorderStyle.Fixed3D
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetToolStripRenderMode", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Copies the font fields to the grid. SetMinColWidth builds its own measuring Font from the
    ''' same two fields, so both must be set before widths are measured.
    ''' </summary>
    Private Sub SetFont()
        Try
            oGridList.FontName = m_FontName
            oGridList.FontSize = m_FontSize
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetFont", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Turns the border on every time, so setting GridColor always shows a grid border.
    ''' </summary>
    Private Sub SetGridColor()
        Try
            oGridList.BorderColor = m_GridColor

            oGridList.Border = True
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetGridColor", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Recomputes columns 1 to 7 from their percentages of the width left after the vertical
    ''' scrollbar, and never goes below the measured minimum. For example, a width of 500 and a
    ''' scrollbar of 17 leave 483, so Symbol gets Round(14 * 483 / 100) = Round(67.62) = 68. If its
    ''' minimum were 72, it would get 72.
    ''' </summary>
    Private Sub ResizePictureBox()
        Dim i As Byte
        Dim ColumnWidth As Double
        Try
            If bLoaded Then
                For i = 1 To arrColName.Length - 1
                    ColumnWidth = Math.Round(arrColWidth(i) * (PictureBox1.Width - oGridList.VScorllBar.Width) / 100)
                    If ColumnWidth < arrMinColWidth(i) Then
                        ColumnWidth = arrMinColWidth(i)
                    End If
                    oGridList.ColumnWidth(i) = ColumnWidth
                Next
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub ResizePictureBox", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Disposes the previous Graphics before creating a new one from the handle, so repeated cell
    ''' redraws do not pile up undisposed objects.
    ''' </summary>
    Private Sub GetDC()
        Try
            If gDC IsNot Nothing Then gDC.Dispose()
            gDC = Graphics.FromHwnd(PictureBox1.Handle)
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub GetDC ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Adds rows 2 through 31, thirty rows in all, under header row 1. Replies put record i at row
    ''' i + 2, so record indexes 0 to 29 map onto these rows. Symbol is left aligned and every
    ''' numeric column is right aligned.
    ''' </summary>
    Private Sub DrawRow()
        Dim i As Integer
        Try
            For i = 2 To 31
                oGridList.AddItem("")
                oGridList.TextAlignMatrix(i, idx.Symbol) = StockGridList.TextAlign.Left
                oGridList.TextAlignMatrix(i, idx.AccVal) = StockGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, idx.AccVol) = StockGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, idx.AvgVal5) = StockGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, idx.Last) = StockGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, idx.Chg) = StockGridList.TextAlign.Right
                oGridList.TextAlignMatrix(i, idx.PE) = StockGridList.TextAlign.Right
            Next
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub DrawRow ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Chooses a colour by comparing an input value with a reference value. For example, with a
    ''' reference of 10, an input of 9.5 gives DownColor, 10.5 gives UpColor, and exactly 10 gives
    ''' NoChgColor.
    ''' </summary>
    Public Function GetCompareColor(ByVal dblCompareValue As Double, ByVal dblInputValue As Double) As System.Drawing.Color
        Try

            If dblInputValue < dblCompareValue Then
                Return m_DownColor
            ElseIf dblInputValue > dblCompareValue Then
                Return m_UpColor
            Else
                Return m_NoChgColor
            End If

        Catch ex As Exception

            RaiseEvent SendErrorMsg("Function GetCompareColor ", ex.Message)

        End Try
    End Function

    ''' <summary>
    ''' Shows only the combo and separator that the current type needs: Industry for TypeIndustry,
    ''' Sector for TypeSector. Every other type, including unlisted values, hides both.
    ''' </summary>
    Private Sub SetSymbolType()
        Try
            Select Case SymbolType
                Case enumSymbolType.TypeIndustry
                    tscmbSector.Visible = False
                    tsSeparatorAfterCmbSector.Visible = False

                    tscmbIndustry.Visible = True
                    tsSeparatorAfterCmbIndustry.Visible = True
                Case enumSymbolType.TypeSector
                    tscmbSector.Visible = True
                    tsSeparatorAfterCmbSector.Visible = True

                    tscmbIndustry.Visible = False
                    tsSeparatorAfterCmbIndustry.Visible = False
                Case enumSymbolType.TypeSet, enumSymbolType.TypeSet50, enumSymbolType.TypeSet100, enumSymbolType.TypeMai
                    tscmbSector.Visible = False
                    tsSeparatorAfterCmbSector.Visible = False

                    tscmbIndustry.Visible = False
                    tsSeparatorAfterCmbIndustry.Visible = False
                Case Else
                    tscmbSector.Visible = False
                    tsSeparatorAfterCmbSector.Visible = False

                    tscmbIndustry.Visible = False
                    tsSeparatorAfterCmbIndustry.Visible = False
            End Select
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetSymbolType ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Runs only before load. It binds the grid to PictureBox1, turns off user swap, resize, sort
    ''' and row selection, and builds header row 1 from arrColName.
    ''' </summary>
    Private Sub DrawHeadTable()
        Dim j As Byte
        Try
            If (Not bLoaded) AndAlso (Not oGridList Is Nothing) Then

                oGridList.PictureBox = PictureBox1
                oGridList.ColumnHeaderVisible = True
                oGridList.CanSwapColumn = False
                oGridList.CanResizeColumn = False
                oGridList.CanSortByColumn = False
                oGridList.ColumnBorder3D = Border3DStyle.Adjust
                oGridList.CanSelectionRow = False
                oGridList.AutoScrollBar = True

                oGridList.StepFirstRow = 2
                oGridList.StepFirstCol = 1
                For j = 1 To arrColName.Length - 1
                    ' Initial widths take their percentage of the full picture box width.
                    ' ResizePictureBox later subtracts the scrollbar and applies the minimums.
                    oGridList.AddColumn(arrColName(j), Math.Round(arrColWidth(j) * PictureBox1.Width / 100))
                    oGridList.InitialEditColumn(arrColName(j), Math.Round(arrColWidth(j) * PictureBox1.Width / 100), -1)

                    ' Column 7 is PE, the sorted column, so its header takes the sort header
                    ' colour instead of the normal header colour.
                    If j <> 7 Then
                        oGridList.BackColorMatrix(1, j) = m_HeaderBgColor
                    Else
                        oGridList.BackColorMatrix(1, j) = m_SortHeaderBgColor
                    End If
                    oGridList.ForeColorMatrix(1, j) = m_FontHeaderColor
                    oGridList.TextMatrix(1, j) = arrColName(j)
                    oGridList.FontBoldMatrix(1, j) = True
                    oGridList.TextAlignMatrix(1, j) = StockGridList.TextAlign.Center

                Next
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub DrawHeadTable", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Public, so callers can update one cell. Identical text is skipped; otherwise only that cell
    ''' is drawn with a freshly made gDC, rather than the whole picture box being refreshed.
    ''' </summary>
    Public Sub RefreshTextMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Value As String)
        Try
            If oGridList.TextMatrix(Row, Col) <> Value Then
                GetDC()
                oGridList.TextMatrix(Row, Col) = Value
                oGridList.DrawCell(Row, Col, gDC)

            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub RefreshTextMatrix ", ex.Message)

        End Try
    End Sub

    Private Sub InitialSymbolType()
        ' The order and spelling of these items must match the Select Case strings in both
        ' tscmbSymbolType handlers, because the selected text is mapped back to enumSymbolType.
        Dim strListOfSymbolType As String = "ALL;SET;SET50;SET100;MAI;INDUSTRY;SECTOR"
        Dim arrListOfSymbolType() As String = Nothing
        Try
            arrListOfSymbolType = Split(strListOfSymbolType, ";")
            tscmbSymbolType.Items.Clear()
            tscmbSymbolType.Items.AddRange(arrListOfSymbolType)
            If tscmbSymbolType.Items.Count > 0 Then

                ' A positive type is mapped to a combo item through GetIndexBySymbolType. Zero or
                ' below selects the first item, "ALL".
                If IsNumeric(SymbolType) AndAlso CInt(SymbolType) > 0 Then
                    tscmbSymbolType.SelectedItem = GetIndexBySymbolType(CInt(SymbolType))
                Else
                    tscmbSymbolType.SelectedIndex = 0
                End If
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub InitialSymbolType ", ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Parses strListOfIndustry, for example "A;1|B;2", into name-to-number entries, fills the
    ''' Industry combo from them, and then picks the current industry.
    ''' </summary>
    Private Sub InitialIndustry()
        Dim arrListOfIndustry() As String
        Dim arrIndustry() As String = Nothing
        Dim i As Byte
        Dim industryData As clsSymbolType
        Dim industryData2 As clsSymbolType
        Try
            ' Parsing happens only while the dictionary is empty, so later calls only rebuild the
            ' combo items. Empty entries and empty names are skipped, and a repeated name keeps
            ' its first number.
            If strListOfIndustry <> "" AndAlso dictIndustry.Count = 0 Then

                arrListOfIndustry = Split(strListOfIndustry, "|")
                For i = 0 To arrListOfIndustry.Length - 1
                    If arrListOfIndustry(i) <> "" Then
                        arrIndustry = Split(arrListOfIndustry(i), ";")
                        If arrIndustry(0) <> "" Then
                            If Not dictIndustry.ContainsKey(arrIndustry(0)) Then
                                industryData = New clsSymbolType
                                industryData.Name = arrIndustry(0)
                                industryData.No = arrIndustry(1)
                                dictIndustry.Add(industryData.Name, industryData)
                            End If
                        End If

                    End If
                Next
            End If

            If dictIndustry.Count > 0 Then
                tscmbIndustry.Items.Clear()
                For Each industryData2 In dictIndustry.Values
                    tscmbIndustry.Items.Add(industryData2.Name)
                Next
            End If

            ' If the current industry is blank or not in the list, the first item is selected and
            ' written back through Industry. Otherwise the stored name is selected as it is.
            If ((strIndustry = "") OrElse (Not dictIndustry.ContainsKey(strIndustry))) AndAlso tscmbIndustry.Items.Count <> 0 Then
                tscmbIndustry.SelectedIndex = 0
                Industry = tscmbIndustry.SelectedItem
            Else
                tscmbIndustry.SelectedItem = strIndustry
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub InitialIndustry ", ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Follows the same parse-once and fallback-selection rules as InitialIndustry, using
    ''' strListOfSector, dictSector and the Sector combo. The fallback writes back through Sector.
    ''' </summary>
    Private Sub InitialSector()
        Dim arrListOfSector() As String
        Dim arrSector() As String = Nothing
        Dim i As Byte
        Dim sectorData As clsSymbolType
        Dim sectorData2 As clsSymbolType
        Try
            If strListOfSector <> "" AndAlso dictSector.Count = 0 Then

                tscmbSector.Items.Clear()
                arrListOfSector = Split(strListOfSector, "|")
                For i = 0 To arrListOfSector.Length - 1
                    If arrListOfSector(i) <> "" Then
                        arrSector = Split(arrListOfSector(i), ";")
                        If arrSector(0) <> "" Then
                            If Not dictSector.ContainsKey(arrSector(0)) Then
                                sectorData = New clsSymbolType
                                sectorData.Name = arrSector(0)
                                sectorData.No = arrSector(1)
                                dictSector.Add(sectorData.Name, sectorData)
                            End If
                        End If

                    End If
                Next
            End If

            If dictSector.Count > 0 Then
                tscmbSector.Items.Clear()
                For Each sectorData2 In dictSector.Values
                    tscmbSector.Items.Add(sectorData2.Name)
                Next
            End If

            If ((strSector = "") OrElse (Not dictSector.ContainsKey(strSector))) AndAlso tscmbSector.Items.Count <> 0 Then
                tscmbSector.SelectedIndex = 0
                Sector = tscmbSector.SelectedItem
            Else
                tscmbSector.SelectedItem = strSector
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub InitialSector ", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Selects the item by the enum's name, which works because the item texts are exactly
    ''' "Ascending" and "Descending", the same names tscmbSortType_SelectedIndexChanged maps back.
    ''' </summary>
    Private Sub InitialSortType()
        Try
            tscmbSortType.Items.Clear()
            tscmbSortType.Items.Add("Ascending")
            tscmbSortType.Items.Add("Descending")
            tscmbSortType.SelectedItem = SortType.ToString
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub InitialSortType ", ex.Message)

        End Try


    End Sub

    Private Sub SetTextColWidth()
        'จัดเก็บค่า Character ที่ยาวที่สุดใน Column นั้น ๆ
        Try
            ' Index 0 stays empty because every loop over these entries starts at 1. Each entry is
            ' sample text sized for its column; for example, Last reserves the width of "000.00"
            ' and Symbol the width of its own header word.
            arrTextColWidth(0) = ""
            arrTextColWidth(1) = "Symbol"
            arrTextColWidth(2) = "000.00"
            arrTextColWidth(3) = "00.00"

            arrTextColWidth(5) = "0,000"
            arrTextColWidth(4) = "0,000"
            arrTextColWidth(6) = "0,000"
            arrTextColWidth(7) = "000.00"
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetArrayTextColWidth ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Measures each sample string in the grid font with gDC, rounded to whole units; for example,
    ''' a width of 41.6 becomes 42. The temporary Font is disposed in Finally, even when measuring
    ''' fails.
    ''' </summary>
    Private Sub SetMinColWidth()
        Dim i As Byte
        Dim MeasureString As New SizeF
        Dim FontGrid As Font = Nothing
        Try

            FontGrid = New Font(m_FontName, m_FontSize)
            For i = 1 To arrColName.Length - 1
                MeasureString = gDC.MeasureString(arrTextColWidth(i), FontGrid)
                arrMinColWidth(i) = Math.Round(MeasureString.Width)
            Next
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetMinColWidth ", ex.Message)

        Finally
            If FontGrid IsNot Nothing Then FontGrid.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Repaints the PE, AccVal and AvgVal5 cells of every data row in the value colour. Cells
    ''' already in that colour are skipped by RefreshFontColor.
    ''' </summary>
    Private Sub SetValueColor()
        Dim i As Byte
        Try
            For i = 2 To oGridList.Rows
                RefreshFontColor(i, idx.PE, m_ValueColor)
                RefreshFontColor(i, idx.AccVal, m_ValueColor)
                RefreshFontColor(i, idx.AvgVal5, m_ValueColor)

            Next
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetValueColor ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Recolours header cells 1 to 7 and also sets PolygonColor, the colour of the sort polygon
    ''' drawn in the PE header.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Dim i As Byte
        Try
            For i = 1 To arrColName.Length - 1
                RefreshFontColor(1, i, m_FontHeaderColor)

            Next
            If Not oGridList Is Nothing Then
                oGridList.PolygonColor = m_FontHeaderColor

            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetFontHeaderColor ", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Clearing bIsGetWs while redrawing keeps DataIn, clicks and new requests out until every
    ''' symbol has redrawn its row. The flag is then set back to True.
    ''' </summary>
    Private Sub SetDisplayVolume()
        Dim objSymbol As clsSymbol
        Try
            bIsGetWs = False
            If Not dictSymbols Is Nothing AndAlso dictSymbols.Count > 0 Then
                For Each objSymbol In dictSymbols.Values
                    objSymbol.RefreshTextMatrix(Me)
                Next
            End If
            bIsGetWs = True
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetDisplayVolume ", ex.Message)

        End Try


    End Sub

    Private Sub SetVolumeColor()
        Dim i As Byte
        Try

            For i = 2 To oGridList.Rows
                RefreshFontColor(i, idx.AccVol, m_VolumeColor)
            Next
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetVolumeColor ", ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Each symbol redraws its own cells with the current colour fields, so a changed Up, Down,
    ''' NoChg, Ceiling or Floor colour shows on every row.
    ''' </summary>
    Private Sub SetFontColor()
        Dim objSymbol As clsSymbol
        Try

            If Not dictSymbols Is Nothing AndAlso dictSymbols.Count > 0 Then
                For Each objSymbol In dictSymbols.Values
                    objSymbol.RefreshTextMatrix(Me)
                Next
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetFontColor ", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Errors here are caught silently, with no SendErrorMsg, unlike the other setters.
    ''' </summary>
    Private Sub SetFlashColor()
        Try
            If Not oGridList Is Nothing Then
                oGridList.FlashColor = m_FlashColor

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Repaints header cell (1, 7), the PE header, and passes the same colour to the grid as
    ''' SortColor.
    ''' </summary>
    Private Sub SetSortHeaderBgColor()
        Try
            RefreshBgColor(1, 7, m_SortHeaderBgColor)
            If Not oGridList Is Nothing Then
                oGridList.SortColor = m_SortHeaderBgColor
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetSortHeaderBgColor ", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Skips column 7 so that the sort header colour on PE is kept.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Dim i As Byte
        Try

            For i = 1 To arrColName.Length - 1
                If i <> 7 Then
                    RefreshBgColor(1, i, m_HeaderBgColor)
                End If
            Next
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetHeaderBgColor ", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Like RefreshFontColor: an unchanged colour is skipped, and a change redraws just that cell.
    ''' </summary>
    Private Sub RefreshBgColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As Color)
        Try
            If oGridList.BackColorMatrix(Row, Col) <> Color Then
                GetDC()
                oGridList.BackColorMatrix(Row, Col) = Color
                oGridList.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub RefreshBgColor ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Public so that row owners can recolour one cell. Comparing first avoids redrawing when
    ''' nothing changed.
    ''' </summary>
    Public Sub RefreshFontColor(ByVal Row As Integer, ByVal Col As Integer, ByVal Color As Color)
        Try
            If oGridList.ForeColorMatrix(Row, Col) <> Color Then
                GetDC()
                oGridList.ForeColorMatrix(Row, Col) = Color
                oGridList.DrawCell(Row, Col, gDC)
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub RefreshFontColor ", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Labels and buttons take the toolbar colours, text boxes and combo boxes take their own
    ''' pairs, and other item types such as separators are left unchanged.
    ''' </summary>
    Private Sub SetToolStripBgColor()

        Dim obj As Object

        Try

            tsTopMenu.BackColor = ToolStripBgColor
            tsTopMenu.ForeColor = ToolStripForeColor

            For Each obj In tsTopMenu.Items
                If TypeOf obj Is ToolStripLabel Then
                    CType(obj, ToolStripLabel).BackColor = ToolStripBgColor
                    CType(obj, ToolStripLabel).ForeColor = ToolStripForeColor
                ElseIf TypeOf obj Is ToolStripButton Then
                    CType(obj, ToolStripButton).BackColor = ToolStripBgColor
                    CType(obj, ToolStripButton).ForeColor = ToolStripForeColor
                ElseIf TypeOf obj Is ToolStripTextBox Then
                    CType(obj, ToolStripTextBox).BackColor = TextBoxBgColor
                    CType(obj, ToolStripTextBox).ForeColor = TextBoxForeColor
                ElseIf TypeOf obj Is ToolStripComboBox Then
                    CType(obj, ToolStripComboBox).BackColor = ComboBoxBgColor
                    CType(obj, ToolStripComboBox).ForeColor = ComboBoxForeColor
                End If
            Next

        Catch ex As Exception
            RaiseEvent SendErrorMsg("Sub SetToolStripBgColor ", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Resets each data row's Last cell background as well as the grid and picture box backgrounds,
    ''' so that cell always starts from the plain background.
    ''' </summary>
    Private Sub SetBgColor()
        Dim i As Integer
        Try
            oGridList.BackColor = m_BgColor
            PictureBox1.BackColor = m_BgColor

            For i = 2 To oGridList.Rows
                oGridList.BackColorMatrix(i, idx.Last) = m_BgColor
            Next

        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetBgColor", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Accepts numeric text from 0 to MaxAvgVal5 inclusive. For example, "25.5" is stored through
    ''' AvgVal5 and returns True, while "-1" or "abc" shows the alert and falls through to the
    ''' default return value, False.
    ''' </summary>
    Private Function IsValidFormData() As Boolean
        Try
            If IsNumeric(tstxtAvgVal5.Text) Then
                If (CDbl(tstxtAvgVal5.Text) >= 0) AndAlso (CDbl(tstxtAvgVal5.Text) <= dblMaxAvgVal5) Then
                    AvgVal5 = tstxtAvgVal5.Text
                    Return True
                Else
                    ShowMsgBoxAlert()
                End If
            Else


                ShowMsgBoxAlert()

            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Function IsValidFormData", ex.Message)

        End Try

    End Function

    ''' <summary>
    ''' After the warning, puts the last accepted AvgVal5 back into the box and focuses it, so the
    ''' user edits from a valid value.
    ''' </summary>
    Private Sub ShowMsgBoxAlert()
        Try
            MsgBox("AvgVal5(K฿) is not valid. (Only 0.00 - " & Format(dblMaxAvgVal5, "#,##0.00") & ").", MsgBoxStyle.Exclamation, "Warning Alert")
            tstxtAvgVal5.Text = Format(AvgVal5, "#,##0.00")
            tstxtAvgVal5.Focus()

        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub ShowMsgBoxAlert", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' In the Disable and Visible modes, the filter is forced back to ALL with the default AvgVal5.
    ''' Because bLoaded is still False during load, the combo change here does not trigger its
    ''' handler.
    ''' </summary>
    Private Sub RestorePermission()
        Try
            If (DisplayAdvanceMode = enumPermission.Disable) OrElse (DisplayAdvanceMode = enumPermission.Visible) Then
                SymbolType = enumSymbolType.TypeAll
                AvgVal5 = dblDefaultAvgVal5
                tscmbSymbolType.SelectedIndex = 0
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub RestorePermission", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' A zero value becomes the default, and a value above the maximum is clamped. For example,
    ''' 2,000,000 becomes 1,000,000 and the box shows "1,000,000.00". Because the AvgVal5 getter
    ''' rounds, 0.004 also counts as zero.
    ''' </summary>
    Private Sub SetDefaultAvgVal5()
        Try
            If AvgVal5 = 0 Then

                tstxtAvgVal5.Text = Format(dblDefaultAvgVal5, "#,##0.00")
                AvgVal5 = dblDefaultAvgVal5
            Else
                If AvgVal5 > dblMaxAvgVal5 Then

                    AvgVal5 = dblMaxAvgVal5

                End If
                tstxtAvgVal5.Text = Format(AvgVal5, "#,##0.00")
            End If
            tstxtAvgVal5.ToolTipText = "AvgVal5(M฿) (Only 0.00 - " & Format(dblMaxAvgVal5, "#,##0.00") & ")."
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetDefaultAvgVal5", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Blanks columns 1 to 7 of every data row and restores the plain background of each Last cell,
    ''' so no old content or highlight remains before new records are placed.
    ''' </summary>
    Private Sub ClearGridList()
        Dim i, j As Byte
        Try
            If bLoaded Then
                For i = 2 To oGridList.Rows
                    For j = 1 To arrColName.Length - 1
                        oGridList.TextMatrix(i, j) = ""
                    Next
                    If oGridList.BackColorMatrix(i, idx.Last) <> m_BgColor Then
                        oGridList.BackColorMatrix(i, idx.Last) = m_BgColor

                    End If
                Next

            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub ClearGridList", ex.Message)

        End Try

    End Sub

#End Region

#Region "Receive Data"

    ''' <summary>
    ''' Applies a pushed message to a listed symbol and redraws that row. Messages are ignored while
    ''' a request or redraw is running, or when the list is empty.
    ''' </summary>
    Public Sub DataIn(ByVal strText As String)
        Dim strSymbol As String
        Dim dblLast As Double
        Dim objSymbol As clsSymbol
        Try

            If bIsGetWs AndAlso (Not dictSymbols Is Nothing) AndAlso (dictSymbols.Count > 0) Then

                oMsg.DataInMsg(strText)

                ' Only "LE" messages are handled. Any other type returns before the symbol is
                ' looked up.
                If oMsg.MsgType <> "LE" Then
                    Exit Sub
                End If
                strSymbol = oMsg.GetValue(Message.SET_LE.Symbol)
                ' Symbols that were not in the last reply are ignored, so the grid only changes
                ' for its own rows.
                If dictSymbols.ContainsKey(strSymbol) Then

                    objSymbol = dictSymbols.Item(strSymbol)

                    With objSymbol
                        ' The old Last value is kept so that the flash decision below can compare
                        ' it with the new one.
                        dblLast = .Last
                        .Last = oMsg.GetValue(Message.SET_LE.ExcPrice)
                        .Chg = oMsg.GetValue(Message.SET_LE.Change)
                        .Prev = oMsg.GetValue(Message.SET_LE.Prev)
                        .AccVol = oMsg.GetValue(Message.SET_LE.AccVolume)

                        .AvgVal5 = oMsg.GetValue(Message.SET_LE.AvgVal5)
                        ' Ceiling and Floor are read by position from the end of the field list,
                        ' the third and second from last, rather than by name.
                        .Ceiling = oMsg.GetValue(oMsg.GetFieldCount - 3)
                        .Floor = oMsg.GetValue(oMsg.GetFieldCount - 2)

                    End With
                    dictSymbols.Item(strSymbol) = objSymbol

                    objSymbol.RefreshTextMatrix(Me)
                    ' Flashes column 2 (Last) only when the price actually changed. An update with
                    ' the same price redraws the row but does not flash.
                    If bFlash Then
                        If dblLast <> objSymbol.Last Then
                            oGridList.FlashActive(objSymbol.Row, 2)
                        End If
                    End If
                End If

            End If

        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub DataIn", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Starts a reload when no request is pending and the AvgVal5 box is valid. ItemChange is
    ''' raised either way, even when no request is sent.
    ''' </summary>
    Private Sub GetWebService()
        Dim strGroupId As String
        Try
            If bIsGetWs Then
                If IsValidFormData() Then
                    RaiseEvent StartGetWs("", "")

                    ' Clearing the dictionary first and then clearing bIsGetWs stops DataIn from
                    ' updating rows that are about to be rebuilt.
                    dictSymbols.Clear()
                    bIsGetWs = False

                    RaiseEvent EnableLoading()

                    ClearGridList()
                    ' With bIsGetWs now False, SetCanUseControl disables the whole toolbar until
                    ' the reply arrives.
                    SetCanUseControl()
                    SetSortType()

                    tstxtAvgVal5.Text = Format(dblAvgVal5, "#,##0.00")
                    tslblDescription.Text = "Loading..."

                    ' The group id is filled in only for the Industry and Sector types, from the
                    ' selected combo item. For every other type it stays empty.
                    strGroupId = ""
                    If SymbolType = enumSymbolType.TypeIndustry Then
                        strGroupId = GetIndustryNoByIndustryName(CStr(tscmbIndustry.SelectedItem))
                    ElseIf SymbolType = enumSymbolType.TypeSector Then
                        strGroupId = GetSectorNoBySectorName(CStr(tscmbSector.SelectedItem))
                    End If

                    ' Request text is "type|group|sort|value", with the enums sent as integers.
                    ' For example, a non-industry, non-sector type gives "<type>||<sort>|<value>".
                    ' The reply arrives in ws_ReturnValueCompleted.
                    ws.ReturnValueAsync(m_KeyAuth, "080", CInt(SymbolType) & "|" & strGroupId & "|" & CInt(SortType) & "|" & ConvertToMillion(AvgVal5))

                End If
            End If

            ' During LoadControl bLoaded is still False, so this refresh is skipped; LoadControl
            ' repaints at its own end.
            If bLoaded Then
                PictureBox.Refresh()

            End If

            RaiseEvent ItemChange(SymbolType, Industry, Sector, SortType, AvgVal5)
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub GetWebServive", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' While a request is pending, the whole toolbar is disabled. Otherwise the mode decides:
    ''' Disable leaves only the sort combo usable, Usable enables the toolbar, and Visible hides the
    ''' selection, industry, sector and AvgVal5 controls.
    ''' </summary>
    Private Sub SetCanUseControl()
        Try
            If bIsGetWs = False Then
                tsTopMenu.Enabled = False
            Else
                If Me.DisplayAdvanceMode = enumPermission.Disable Then
                    tsTopMenu.Enabled = True
                    tscmbSymbolType.Enabled = False
                    tscmbIndustry.Enabled = False
                    tscmbSector.Enabled = False
                    tstxtAvgVal5.Enabled = False
                    tscmbSortType.Enabled = True

                ElseIf Me.DisplayAdvanceMode = enumPermission.Usable Then
                    tsTopMenu.Enabled = True

                ElseIf Me.DisplayAdvanceMode = enumPermission.Visible Then
                    tsTopMenu.Enabled = True
                    tslblSelect.Visible = False
                    tscmbSymbolType.Visible = False
                    tsSeparatorAfterCmbSymbolType.Visible = False

                    tscmbIndustry.Visible = False
                    tsSeparatorAfterCmbIndustry.Visible = False

                    tscmbSector.Visible = False
                    tsSeparatorAfterCmbSector.Visible = False

                    tslblAvgVal5.Visible = False
                    tstxtAvgVal5.Visible = False
                    tsSeparatorAfterTxtAvgVal5.Visible = False

                End If
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetDisableControl", ex.Message)

        End Try


    End Sub

#End Region

#Region "Load Control"

    ''' <summary>
    ''' Runs once. The order matters: gDC must exist before SetMinColWidth, the header and rows must
    ''' exist before the colours are applied to them, and bLoaded is set last so that setters called
    ''' during loading only store their values.
    ''' </summary>
    Public Sub LoadControl()
        Try
            If Not bLoaded Then

                GetDC()

                InitialSymbolType()
                InitialIndustry()
                InitialSector()
                InitialSortType()

                SetGridColor()
                SetFont()
                SetFlashColor()

                DrawHeadTable()

                DrawRow()
                ' Once the grid has its columns and rows: it also recolours the rows' column 2.
                SetBgColor()
                SetTextColWidth()
                SetMinColWidth()

                SetSymbolType()
                SetFontHeaderColor()
                SetToolStripBgColor()
                ' Checks and shows AvgVal5 before RestorePermission, which may still replace it
                ' with the default in restricted modes.
                SetDefaultAvgVal5()
                SetSortType()
                RestorePermission()
                ' The first request is sent here, before bLoaded is True, so its ItemChange
                ' reaches the host during load.
                GetWebService()

                SetToolStripRenderMode()

                PictureBox1.Refresh()
                ' From here on, property setters repaint immediately and DrawHeadTable will not
                ' rebuild the header.
                bLoaded = True
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub LoadControl", ex.Message)

        End Try


    End Sub

#End Region

#Region "PictureBox1"

    Private Sub wcTop30PE_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

        RaiseEvent Activated()

    End Sub

    ''' <summary>
    ''' A double click on a data row's Last or Chg cell raises DoubleClickColumn. The event carries
    ''' the text after the first dot of the row's Symbol cell and the clicked row and column.
    ''' </summary>
    Private Sub PictureBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        Dim strSymbol As String
        Try
            If bIsGetWs AndAlso oGridList.OnMouseDown(e.X, e.Y) Then
                If oGridList.RowSel <> 1 Then
                    If oGridList.TextMatrix(oGridList.RowSel, idx.Symbol) <> "" Then
                        If oGridList.ColSel = 2 OrElse oGridList.ColSel = 3 Then
                            strSymbol = oGridList.TextMatrix(oGridList.RowSel, idx.Symbol)
                            If strSymbol <> "" Then
                                strSymbol = strSymbol.Trim.ToUpper
                                ' Takes the second dot-separated part; for example, "x.abc"
                                ' becomes "ABC" after upper-casing. Text without a dot throws, and
                                ' the exception goes to SendErrorMsg.
                                strSymbol = Split(strSymbol.Trim, ".")(1)
                            End If
                            RaiseEvent DoubleClickColumn(strSymbol.Trim, oGridList.RowSel, oGridList.ColSel)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDoubleClick", ex.Message)

        End Try

    End Sub

    'Drag
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' Focuses the grid and clears OpenWith first. On a filled data row it then raises OpenWith
        ' with the symbol, and a press on column 1 also starts Drag with that cell's text colour.
        Dim IntCol As Byte
        Dim IntRow As Byte
        Dim StrSymbol As String
        Try
            PictureBox1.Focus()
            RaiseEvent OpenWith("")
            If bIsGetWs Then

                If Not oGridList Is Nothing Then

                    If oGridList.OnMouseDown(e.X, e.Y) Then

                        IntRow = oGridList.RowSel

                        IntCol = oGridList.ColSel
                        If IntRow <> 1 Then
                            StrSymbol = oGridList.TextMatrix(IntRow, idx.Symbol)
                            If StrSymbol <> "" Then
                                StrSymbol = StrSymbol.Trim.ToUpper
                                ' Uses the same "part after the first dot" rule as the
                                ' double-click handler, so both events report the same symbol.
                                StrSymbol = Split(StrSymbol, ".")(1)

                                RaiseEvent OpenWith(StrSymbol.Trim)
                                If IntCol = 1 Then
                                    RaiseEvent Drag(StrSymbol.Trim, oGridList.ForeColorMatrix(IntRow, IntCol))
                                End If
                            End If
                        End If

                    End If
                End If
            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub PictureBox1_MouseDown", ex.Message)

        End Try

    End Sub

#End Region

#Region "oGridList"

    ''' <summary>
    ''' Only tells the host to hide its column tooltip.
    ''' </summary>
    Private Sub oGridList_MouseLeave(ByVal Row As Long, ByVal Col As Long) Handles oGridList.MouseLeave
        If Not oGridList Is Nothing Then
            RaiseEvent MouseLeaveColumn(False)

        End If

    End Sub

    ''' <summary>
    ''' Shows a hand cursor only over filled Last or Chg cells of data rows, the same cells that
    ''' react to a double click.
    ''' </summary>
    Private Sub oGridList_MouseOver(ByVal Row As Long, ByVal Col As Long, ByVal x As Single, ByVal y As Single) Handles oGridList.MouseOver
        Try
            If Not oGridList Is Nothing Then
                If Row > 1 Then
                    If Col = 2 OrElse Col = 3 Then
                        If oGridList.TextMatrix(Row, Col) <> "" Then

                            PictureBox.Cursor = Cursors.Hand
                        Else

                            PictureBox.Cursor = Cursors.Default
                        End If
                    Else

                        PictureBox.Cursor = Cursors.Default
                    End If
                Else

                    PictureBox.Cursor = Cursors.Default

                End If

                ' Header text is sent for the host's tooltip unless it is numeric. Any other
                ' position sends "", which clears it.
                If Row = 1 AndAlso oGridList.TextMatrix(Row, Col) <> "" AndAlso (Not IsNumeric(oGridList.TextMatrix(Row, Col))) Then
                    RaiseEvent MouseOverColumn(oGridList.TextMatrix(Row, Col))
                Else
                    RaiseEvent MouseOverColumn("")

                End If
            End If

        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub oGridList_MouseOver", ex.Message)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Passes wheel scrolling to the grid.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseWheel
        oGridList.OnMouseWheel(sender, e)

    End Sub

    ''' <summary>
    ''' After load, widths are recomputed for the new size and gDC is recreated from the handle
    ''' before repainting, so later single-cell draws use the resized surface.
    ''' </summary>
    Private Sub PictureBox1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Resize
        If bLoaded Then

            ResizePictureBox()
            GetDC()
            PictureBox1.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' The Enter key moves through the toolbar: type, then sort (or industry or sector), then the
    ''' AvgVal5 box, where Enter sends the request.
    ''' </summary>
    Private Sub tscmbSortType_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tscmbSortType.KeyDown
        If e.KeyCode = Keys.Enter Then
            tstxtAvgVal5.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Maps the chosen text back to SortType and notifies the host, but does not reload; the grid
    ''' polygon changes at the next request. Focus moves to the AvgVal5 box even before load.
    ''' </summary>
    Private Sub tscmbSortType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscmbSortType.SelectedIndexChanged
        Try
            If (Not tscmbSortType Is Nothing) AndAlso (bLoaded) AndAlso Not tscmbSortType.SelectedItem Is Nothing Then
                If tscmbSortType.SelectedItem = "Ascending" Then
                    SortType = enumSortType.Ascending
                ElseIf tscmbSortType.SelectedItem = "Descending" Then
                    SortType = enumSortType.Descending

                End If

                RaiseEvent ItemChange(SymbolType, Industry, Sector, SortType, AvgVal5)
            End If

            tstxtAvgVal5.Focus()

        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub tscmbSortType_SelectedIndexChanged", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Same mapping as the selection handler, but it runs on Enter without the bLoaded check.
    ''' Industry and Sector move focus to their own combo; every other type moves it to the sort
    ''' combo.
    ''' </summary>
    Private Sub tscmbSymbolType_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tscmbSymbolType.KeyDown
        Try

            If e.KeyCode = Keys.Enter Then

                Select Case tscmbSymbolType.SelectedItem
                    Case "ALL"
                        SymbolType = enumSymbolType.TypeAll
                        tscmbSortType.Focus()
                    Case "SET"
                        SymbolType = enumSymbolType.TypeSet
                        tscmbSortType.Focus()
                    Case "SET50"
                        SymbolType = enumSymbolType.TypeSet50
                        tscmbSortType.Focus()
                    Case "SET100"
                        SymbolType = enumSymbolType.TypeSet100
                        tscmbSortType.Focus()
                    Case "MAI"
                        SymbolType = enumSymbolType.TypeMai
                        tscmbSortType.Focus()
                    Case "INDUSTRY"
                        SymbolType = enumSymbolType.TypeIndustry
                        tscmbIndustry.Focus()
                    Case "SECTOR"
                        SymbolType = enumSymbolType.TypeSector
                        tscmbSector.Focus()
                End Select

                RaiseEvent ItemChange(SymbolType, Industry, Sector, SortType, AvgVal5)
            End If

        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub tscmbSymbolType_KeyDown", ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Ignores the selections made during load, such as in InitialSymbolType and RestorePermission,
    ''' because bLoaded is still False then. After load, the SymbolType setter also switches which
    ''' group combo is visible.
    ''' </summary>
    Private Sub tscmbSymbolType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscmbSymbolType.SelectedIndexChanged
        Try
            If tscmbSymbolType.Items.Count <> 0 AndAlso Not tscmbSymbolType.SelectedItem Is Nothing AndAlso (bLoaded) Then

                Select Case tscmbSymbolType.SelectedItem
                    Case "ALL"
                        SymbolType = enumSymbolType.TypeAll
                        tscmbSortType.Focus()
                    Case "SET"
                        SymbolType = enumSymbolType.TypeSet
                        tscmbSortType.Focus()
                    Case "SET50"
                        SymbolType = enumSymbolType.TypeSet50
                        tscmbSortType.Focus()
                    Case "SET100"
                        SymbolType = enumSymbolType.TypeSet100
                        tscmbSortType.Focus()
                    Case "MAI"
                        SymbolType = enumSymbolType.TypeMai
                        tscmbSortType.Focus()
                    Case "INDUSTRY"
                        SymbolType = enumSymbolType.TypeIndustry
                        tscmbIndustry.Focus()
                    Case "SECTOR"
                        SymbolType = enumSymbolType.TypeSector
                        tscmbSector.Focus()
                End Select
                RaiseEvent ItemChange(SymbolType, Industry, Sector, SortType, AvgVal5)

            End If
        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub tscmbSymbolType_SelectedIndexChanged", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Decoder applied to each symbol field of a reply before it is used as the dictionary key.
    ''' </summary>
    Dim oEncryptDecrypt As New EncryptCharacter
    ''' <summary>
    ''' Handles the reply to GetWebService. The reply text is "header#records", where records are
    ''' separated by "|" and fields by ";". Each row has eleven fields, from the symbol at index 0
    ''' to BoardLot at index 10.
    ''' </summary>
    Private Sub ws_ReturnValueCompleted(ByVal sender As Object, ByVal e As TorneRel.Libraries.WebService.wsRef.ReturnValueCompletedEventArgs) Handles ws.ReturnValueCompleted
        Dim strResult As String = ""
        Try

            Dim arrSender() As String
            Dim arrRecords() As String
            Dim arrValue() As String
            Dim i As Integer
            Dim objSymbol As clsSymbol
            Try
                RaiseEvent Disableloading()
                ' The idle state is restored before parsing, so DataIn and clicks work again even
                ' if parsing fails.
                bIsGetWs = True
                Try
                    ' If reading the result throws, strResult stays "" and only "Load fail." is
                    ' shown; the rows stay cleared.
                    strResult = e.Result
                Catch ex As Exception
                    tslblDescription.Text = "Load fail."
                End Try

                If strResult <> "" Then
                    ' The part before "#" goes through ConvertDate into the description label. The
                    ' record list after it is parsed only when it is not empty.
                    arrSender = Split(strResult, "#")
                    If arrSender(0) <> "" Then
                        tslblDescription.Text = ConvertDate(arrSender(0))
                    End If
                    If arrSender(1) <> "" Then
                        arrRecords = Split(arrSender(1), "|")
                        arrValue = Nothing
                        For i = 0 To arrRecords.Length - 1
                            If arrRecords(i) <> "" Then
                                arrValue = Split(arrRecords(i), ";")
                                If arrValue(0) <> "" Then
                                    objSymbol = New clsSymbol
                                    With objSymbol
                                        .Symbol = oEncryptDecrypt.Decode(arrValue(0))
                                        .AccVal = arrValue(1)
                                        .Last = arrValue(2)
                                        .Chg = arrValue(3)
                                        .PE = arrValue(4)
                                        .Ceiling = arrValue(5)
                                        .Floor = arrValue(6)
                                        .AvgVal5 = arrValue(7)
                                        ' The row comes from the record's position, not from a
                                        ' count of added symbols. An empty record still uses up
                                        ' its row, so record 3 always lands on row 5.
                                        .Row = i + 2

                                        .AccVol = arrValue(8)
                                        .Prev = arrValue(9)
                                        .BoardLot = arrValue(10)

                                    End With
                                    ' A repeated symbol keeps its first record, and later copies
                                    ' are neither stored nor drawn.
                                    If Not dictSymbols.ContainsKey(objSymbol.Symbol) Then
                                        dictSymbols.Add(objSymbol.Symbol, objSymbol)
                                        objSymbol.AddDataToGrid(Me)
                                    End If
                                End If
                            End If

                        Next
                    End If
                End If

                If dictSymbols.Count > 0 Then
                    PictureBox.Refresh()
                    PictureBox1.Focus()
                End If

            Catch ex As Exception
                RaiseEvent SendErrorMsg("Sub ws_ReturnValueCompleted", ex.Message)

            End Try

        Finally

            ' Raised in Finally, so the host always gets LoadComplete, even after an error.
            RaiseEvent LoadComplete("", "")

        End Try
        ' Runs after the reply has been handled, when bIsGetWs is True again, so the toolbar is
        ' re-enabled according to DisplayAdvanceMode.
        SetCanUseControl()
    End Sub

    ''' <summary>
    ''' Clicking Go reports activation and then tries a reload. The reload is ignored if a request
    ''' is still pending.
    ''' </summary>
    Private Sub tsbtnGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbtnGo.Click
        RaiseEvent Activated()
        GetWebService()

    End Sub

    ''' <summary>
    ''' Enter in the AvgVal5 box sends the request, ending the keyboard chain.
    ''' </summary>
    Private Sub tstxtAvgVal5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tstxtAvgVal5.KeyDown
        If e.KeyCode = Keys.Enter Then
            GetWebService()
        End If

    End Sub

    ''' <summary>
    ''' One handler serves both group combos. Enter moves on to the sort combo.
    ''' </summary>
    Private Sub tscmbIndustry_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tscmbIndustry.KeyDown, tscmbSector.KeyDown
        If e.KeyCode = Keys.Enter Then
            tscmbSortType.Focus()
        End If
    End Sub

    ''' <summary>
    ''' After load, stores the chosen industry, which the next request turns into a group id, and
    ''' notifies the host. Focus always moves to the sort combo.
    ''' </summary>
    Private Sub tscmbIndustry_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscmbIndustry.SelectedIndexChanged
        If Not tscmbIndustry.SelectedItem Is Nothing AndAlso bLoaded Then

            Industry = tscmbIndustry.SelectedItem

            RaiseEvent ItemChange(SymbolType, Industry, Sector, SortType, AvgVal5)

        End If
        tscmbSortType.Focus()
    End Sub

    ''' <summary>
    ''' Works like the industry handler, but for Sector. Focus always moves to the sort combo.
    ''' </summary>
    Private Sub tscmbSector_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tscmbSector.SelectedIndexChanged
        If Not tscmbSector.SelectedItem Is Nothing AndAlso bLoaded Then

            Sector = tscmbSector.SelectedItem

            RaiseEvent ItemChange(SymbolType, Industry, Sector, SortType, AvgVal5)

        End If
        tscmbSortType.Focus()
    End Sub

    ''' <summary>
    ''' Selects from position 0 for the trimmed length of the text, so typing replaces the value.
    ''' For example, "10.00" selects all five characters. Empty boxes and non-text-box senders are
    ''' left alone.
    ''' </summary>
    Private Sub SetTextBoxFocus(ByRef obj As Object)
        Try
            If TypeOf obj Is ToolStripTextBox Then
                If CType(obj, ToolStripTextBox).Text <> "" Then
                    CType(obj, ToolStripTextBox).SelectionStart() = 0
                    CType(obj, ToolStripTextBox).SelectionLength() = CType(obj, ToolStripTextBox).Text.Trim.Length
                    CType(obj, ToolStripTextBox).Focus()
                End If
            End If

        Catch ex As Exception

            RaiseEvent SendErrorMsg("Sub SetTextBoxFocus", ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Any click on the toolbar or its items reports activation. Only a text box sender also gets
    ''' its text selected.
    ''' </summary>
    Private Sub tsTopMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsTopMenu.Click, tslblAvgVal5.Click, tslblAvgVal5.Click, tslblSelect.Click, tsSeparatorAfterBtnGo.Click, tsSeparatorAfterTxtAvgVal5.Click, tsSeparatorAfterCmbSector.Click, tsSeparatorAfterCmbSortType.Click, tsSeparatorAfterCmbSymbolType.Click, tsSeparatorAfterCmbIndustry.Click, tslblSortType.Click, tstxtAvgVal5.Click, _
        tslblDescription.Click, tsSeparatorAftertslblDescription.Click
        RaiseEvent Activated()
        SetTextBoxFocus(sender)
    End Sub

    ''' <summary>
    ''' Sets the PE header polygon to type 0 for Ascending and to type 1 for any other sort, then
    ''' turns drawing on. GetWebService calls it at every request, so the polygon follows the sort
    ''' sent to the server.
    ''' </summary>
    Private Sub SetSortType()
        If Not oGridList Is Nothing Then
            If Me.SortType = enumSortType.Ascending Then
                oGridList.GetColumnByName(arrColName(7)).TypeDrawPolygon = 0

            Else
                oGridList.GetColumnByName(arrColName(7)).TypeDrawPolygon = 1

            End If
            oGridList.GetColumnByName(arrColName(7)).DrawPolygon = True

        End If
    End Sub

End Class
