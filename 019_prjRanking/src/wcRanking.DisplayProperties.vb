' Exposes the appearance, ranking-type and web-service settings of a ranking user control, along
' with the private helpers that push those settings into the grid object oGridList and repaint
' PictureBox1. Most setters act only when the value changes, and they touch the grid only once
' bLoaded is True, so values set earlier are just stored. The Type setter may fetch data through
' GetWebservice and then rebuilds the grid. The column helpers choose column numbers from
' RankingGroup, which SetGroupRanking derives from m_RankingType; row 1 is the header and data
' rows start at 2. Caught exceptions are reported through the SendErrorMsg event by AddErrorToLog.
Imports System.Reflection
Imports prjRanking.clsRelatedFunc
Imports TorneRel.Libraries.WebService.wsRef
Imports TorneRel.Libraries.BroadcastMsg.clsBroadcast
Imports TorneRel.Libraries.EncryptCharacter
Imports prjRanking.clsFunctions
Imports System.Net
Imports prjRanking.clsEntity

Partial Public Class wcRanking
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' The base text color shares SetFontColor with the up, down, floor, ceiling and no-change
    ''' colors, so changing any one of them re-applies the whole price-state coloring, not just one
    ''' color.
    ''' </summary>
    Public Property NormalColor() As System.Drawing.Color
        Get
            Return m_NormalColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_NormalColor Then
                m_NormalColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Switches between showing volume and not; the change is pushed to the grid only after the
    ''' control has loaded.
    ''' </summary>
    Public Property DisplayVolume() As Boolean
        Get
            Return m_DisplayVolume
        End Get
        Set(ByVal Value As Boolean)
            If m_DisplayVolume <> Value Then
                m_DisplayVolume = Value
                If bLoaded Then
                    ' FlagBoardlot is raised before RefreshVolume runs, so that call already sees
                    ' the flag set.
                    FlagBoardlot = True
                    RefreshVolume()
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Selects which ranking the control shows. Setting the current value again does nothing, so no
    ''' fetch or rebuild happens.
    ''' </summary>
    Public Property Type() As enumRankingType
        Get
            Return m_RankingType
        End Get
        Set(ByVal Value As enumRankingType)
            If m_RankingType <> Value Then
                m_RankingType = Value
                ' Impact and ProjectOpen types, and any type not listed here, store the new value
                ' and leave at once. Nothing is fetched and the grid is not rebuilt for them.
                ' Every other listed family calls GetWebservice only when bPermissionAuthen is
                ' True and that family's cached list is Nothing or empty, so a list already filled
                ' is reused.
                Select Case m_RankingType
                    Case enumRankingType.ImpactGainer, enumRankingType.ImpactLoser, _
                         enumRankingType.ProjectOpenGainer, enumRankingType.ProjectOpenLoser
                        Exit Property

                    Case enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser, _
                        enumRankingType.DerivativeValue, enumRankingType.DerivativeVolume
                        If bPermissionAuthen = True Then
                            If oList.ListDerivative Is Nothing OrElse oList.ListDerivative.Count < 1 Then
                                GetWebservice()
                            End If
                        End If

                    Case enumRankingType.DRGainer, enumRankingType.DRLoser, _
                    enumRankingType.DRValue, enumRankingType.DRVolume
                        If bPermissionAuthen = True Then
                            If oList.ListDR Is Nothing OrElse oList.ListDR.Count < 1 Then
                                GetWebservice()
                            End If
                        End If

                    Case enumRankingType.ETFGainer, enumRankingType.ETFLoser, _
                   enumRankingType.ETFValue, enumRankingType.ETFVolume
                        If bPermissionAuthen = True Then
                            If oList.ListETF Is Nothing OrElse oList.ListETF.Count < 1 Then
                                GetWebservice()
                            End If
                        End If

                    Case enumRankingType.ForeignGainer, enumRankingType.ForeignLoser, _
                         enumRankingType.ForeignValue, enumRankingType.ForeignVolume
                        If bPermissionAuthen = True Then
                            If oList.ListForeign Is Nothing OrElse oList.ListForeign.Count < 1 Then
                                GetWebservice()
                            End If
                        End If

                    Case enumRankingType.MainboardGainer, enumRankingType.MainboardLoser, _
                         enumRankingType.MainboardValue, enumRankingType.MainboardVolume
                        If bPermissionAuthen = True Then
                            If oList.ListMainboard Is Nothing OrElse oList.ListMainboard.Count < 1 Then
                                GetWebservice()
                            End If
                        End If

                    Case enumRankingType.MAIGainer, enumRankingType.MAILoser, enumRankingType.MAIValue, enumRankingType.MAIVolume
                        If bPermissionAuthen = True Then
                            If oList.ListMAI Is Nothing OrElse oList.ListMAI.Count < 1 Then
                                GetWebservice()
                            End If
                        End If

                    Case enumRankingType.TfexGainer, enumRankingType.TfexLoser, enumRankingType.TfexVolume, enumRankingType.TfexValue, enumRankingType.TfexOpenInt
                        If bPermissionAuthen = True Then
                            If oList.ListTfex Is Nothing OrElse oList.ListTfex.Count < 1 Then
                                GetWebservice()
                            End If
                        End If


                    Case enumRankingType.TfexGainer_Option, enumRankingType.TfexLoser_Option, enumRankingType.TfexVolume_Option, enumRankingType.TfexValue_Option, enumRankingType.TfexOpenInt_Option
                        If bPermissionAuthen = True Then
                            If oList.ListTfexOption Is Nothing OrElse oList.ListTfexOption.Count < 1 Then
                                GetWebservice()
                            End If
                        End If
                    ' All three swing types test ListMainboard rather than a list of their own, so
                    ' a filled mainboard list stops a fetch for any of them.
                    Case enumRankingType.SwingMainboard, enumRankingType.SwingForeign, enumRankingType.SwingMAI
                        If bPermissionAuthen = True Then
                            If oList.ListMainboard Is Nothing OrElse oList.ListMainboard.Count < 1 Then
                                GetWebservice()
                            End If
                        End If
                    Case enumRankingType.TfexGainer_SingleStk, enumRankingType.TfexLoser_SingleStk, enumRankingType.TfexVolume_SingleStk, enumRankingType.TfexValue_SingleStk, enumRankingType.TfexOpenInt_SingleStk
                        If bPermissionAuthen = True Then
                            If oList.ListTfexSingleStk Is Nothing OrElse oList.ListTfexSingleStk.Count < 1 Then
                                GetWebservice()
                            End If
                        End If

                    Case Else
                        Exit Property
                End Select
                ' Runs for every fetched family whether or not the control has loaded: the grid is
                ' emptied, refilled, and then font colors are applied to the new cells, in that
                ' order. Without permission, or with a cached list, the rebuild uses whatever the
                ' list already holds. Only the repaint waits for bLoaded.
                ClearGrid()
                InsertGrid()
                InsertFontColor()
                If bLoaded Then
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike most color setters, this applies to the header row straight away without checking
    ''' bLoaded.
    ''' </summary>
    Public Property FontHeaderColor() As System.Drawing.Color
        Get
            Return m_FontHeaderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FontHeaderColor <> Value Then
                m_FontHeaderColor = Value
                SetFontHeaderColor()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Repaints the whole header row, and SetHeaderBgColor then restores the sort-column highlight
    ''' on top of it.
    ''' </summary>
    Public Property HeaderBgColor() As System.Drawing.Color
        Get
            Return m_HeaderBgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_HeaderBgColor <> Value Then
                m_HeaderBgColor = Value
                If bLoaded Then
                    SetHeaderBgColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes m_SortColumnColor, the background of the header cell for the column the current
    ''' ranking type sorts by (see SetSortHeaderBgColor).
    ''' </summary>
    Public Property SortHeaderBgColor() As System.Drawing.Color
        Get
            Return m_SortColumnColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_SortColumnColor <> Value Then
                m_SortColumnColor = Value
                If bLoaded Then
                    SetSortHeaderBgColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like the other price-state colors, this is stored first and applied through SetFontColor
    ''' only after load.
    ''' </summary>
    Public Property UpColor() As System.Drawing.Color
        Get
            Return m_ColorUp
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_ColorUp Then
                m_ColorUp = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    'set or get color of Down
    Public Property DownColor() As System.Drawing.Color
        Get
            Return m_ColorDown
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_ColorDown Then
                m_ColorDown = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Floor and ceiling colors also go through SetFontColor, so they are re-applied together with
    ''' the up, down and no-change colors.
    ''' </summary>
    Public Property FloorColor() As System.Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_FloorColor <> Value Then
                m_FloorColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    Public Property CeilingColor() As System.Drawing.Color
        Get
            Return m_CeilingColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_CeilingColor <> Value Then
                m_CeilingColor = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    'set or get color of NoChange
    Public Property NoChgColor() As System.Drawing.Color
        Get
            Return m_ColorNoChg
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_ColorNoChg Then
                m_ColorNoChg = Value
                If bLoaded Then
                    SetFontColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applied at once, even before load, to the grid, the control itself and PictureBox1, so all
    ''' three keep the same background.
    ''' </summary>
    Public Property BgColor() As System.Drawing.Color
        Get
            Return m_BgColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_BgColor Then
                m_BgColor = Value
                SetBgcolor()
                PictureBox1.BackColor = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Once loaded, setting a grid color also turns the grid border on (see SetGridColor) and
    ''' repaints.
    ''' </summary>
    Public Property GridColor() As System.Drawing.Color
        Get
            Return m_GridColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_GridColor <> Value Then
                m_GridColor = Value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property DateTimeColor() As System.Drawing.Color
        Get
            Return m_DateTimeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If m_DateTimeColor <> Value Then
                m_DateTimeColor = Value
                If bLoaded Then
                    SetDateTimeColor()
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' The font is changed before SetMinColumnWidth, so column widths are measured with the new
    ''' font. The picture box is then resized to those widths before it repaints.
    ''' </summary>
    Public Property FontName() As String
        Get
            Return m_FontName
        End Get
        Set(ByVal Value As String)
            If Value <> m_FontName Then
                m_FontName = Value
                If bLoaded Then
                    SetFontName()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same sequence as FontName: font, minimum column widths, picture box size, then repaint.
    ''' </summary>
    Public Property FontSize() As Integer
        Get
            Return m_FontSize
        End Get
        Set(ByVal Value As Integer)
            If Value <> m_FontSize Then
                m_FontSize = Value
                If bLoaded Then
                    SetFontSize()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Public Property PrevColor() As System.Drawing.Color
        Get
            Return m_PrevColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_PrevColor Then
                m_PrevColor = Value
                If bLoaded Then
                    SetPrevColor()
                End If
            End If
        End Set
    End Property

    Public Property VolumeColor() As System.Drawing.Color
        Get
            Return m_VolumeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_VolumeColor Then
                m_VolumeColor = Value
                If bLoaded Then
                    SetVolumeColor()
                End If
            End If
        End Set
    End Property

    Public Property ValueColor() As System.Drawing.Color
        Get
            Return m_ValueColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            If Value <> m_ValueColor Then
                m_ValueColor = Value
                If bLoaded Then
                    SetValueColor()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only stored here; applying the flash setting is left to other code that reads m_Flash.
    ''' </summary>
    Public Property Flash() As Boolean
        Get
            Return m_Flash
        End Get
        Set(ByVal Value As Boolean)
            If m_Flash <> Value Then
                m_Flash = Value

            End If
        End Set
    End Property

    ''' <summary>
    ''' Untyped, so it is an Object property compared with &lt;&gt; at run time. A change points
    ''' both the ranking client ws and the historical-day client at the same address.
    ''' </summary>
    Public Property URL()
        Get
            Return m_URL
        End Get
        Set(ByVal Value)
            If m_URL <> Value Then
                m_URL = Value
                ws.Url = m_URL
                wsGetHistoricalDay.Url = m_URL
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as given, with no change check, for code elsewhere that reads m_KeyAuth.
    ''' </summary>
    Public Property KeyAuth()
        Get
            Return m_KeyAuth
        End Get
        Set(ByVal Value)
            m_KeyAuth = Value
        End Set
    End Property

    ''' <summary>
    ''' Write-only and kept nowhere locally: the proxy goes straight to both web-service clients, so
    ''' it cannot be read back from this control.
    ''' </summary>
    Public WriteOnly Property SetIProxy() As WebProxy
        Set(ByVal Value As WebProxy)
            ws.Proxy = Value
            wsGetHistoricalDay.Proxy = Value
        End Set
    End Property

    ''' <summary>
    ''' The same timeout value is passed to both clients, so the two calls share one limit.
    ''' </summary>
    Public WriteOnly Property SetMyTimeOut() As Integer
        Set(ByVal Value As Integer)
            ws.Timeout = Value
            wsGetHistoricalDay.Timeout = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes the keep-alive choice to the MyKeepAlive member of both clients.
    ''' </summary>
    Public WriteOnly Property SetMyKeepAlive() As Boolean
        Set(ByVal Value As Boolean)
            ws.MyKeepAlive = Value
            wsGetHistoricalDay.MyKeepAlive = Value
        End Set
    End Property

    ''' <summary>
    ''' Both clients get the same SOAP protocol version, so a change here affects the ranking and
    ''' historical-day calls alike.
    ''' </summary>
    Public WriteOnly Property SetMySoapVersion() As System.Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal Value As System.Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = Value
            wsGetHistoricalDay.SoapVersion = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes the HTTP version to the MyHttpVersion member of both clients.
    ''' </summary>
    Public WriteOnly Property SetMyHttpVersion() As System.Version
        Set(ByVal Value As System.Version)
            ws.MyHttpVersion = Value
            wsGetHistoricalDay.MyHttpVersion = Value
        End Set
    End Property

#Region "Private Functions"

    'GridColor
    Private Sub SetGridColor()
        ' Setting a grid color always enables the border as well, so there is no way here to keep
        ' a colored grid with no border.
        oGridList.Border = True
        oGridList.BorderColor = m_GridColor
    End Sub

    'BackColor
    Private Sub SetBgcolor()
        ' Keeps the grid background and the control background the same color.
        oGridList.BackColor = m_BgColor
        Me.BackColor = m_BgColor
    End Sub


    'SetFontHeaderColor
    Private Sub SetFontHeaderColor()
        ' Byte loop counter. The header row is row 1; mainboard, impact, Tfex and swing groups
        ' color 11 header cells, while the PO group colors bytColPO cells. Any other group leaves
        ' the header untouched.
        Dim i As Byte
        Try
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupImpact, enumRankingGroup.GroupTfex, enumRankingGroup.GroupSwing
                    For i = 1 To 11
                        RefreshFontColor(1, i, m_FontHeaderColor)
                    Next i

                Case enumRankingGroup.GroupPO
                    For i = 1 To bytColPO
                        RefreshFontColor(1, i, m_FontHeaderColor)
                    Next i
            End Select


        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a StackTrace from the exception with file information requested, so the text can
    ''' include file and line numbers when symbols exist. Any failure is swallowed and gives an
    ''' empty string.
    ''' </summary>
    Public Function GetErrorLineNumber(ByVal oEx As System.Exception) As String
        Dim strErr As String = ""
        Try
            Dim st As New System.Diagnostics.StackTrace(oEx, True)
            strErr = st.ToString.Trim
        Catch ex As Exception

        End Try
        Return strErr
    End Function
    Public Sub AddErrorToLog(ByVal method_name As String, ByVal ex As System.Exception)
        ' Callers pass their class name (DeclaringType) as method_name. The message text combines
        ' GetCurrentMethod as seen inside this method, the exception message and the stack text
        ' from GetErrorLineNumber, and it goes to whoever handles SendErrorMsg.
        RaiseEvent SendErrorMsg(method_name, MethodBase.GetCurrentMethod.ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
    End Sub

    'SetHeaderBgColor
    Private Sub SetHeaderBgColor()
        ' The header row is repainted first and the sort cell is painted afterwards, so the sort
        ' highlight is the one that stays visible.
        Dim i As Byte
        Try
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupImpact, enumRankingGroup.GroupTfex, enumRankingGroup.GroupSwing
                    For i = 1 To 11
                        RefreshBgColor(1, i, m_HeaderBgColor)
                    Next i

                Case enumRankingGroup.GroupPO
                    For i = 1 To bytColPO
                        RefreshBgColor(1, i, m_HeaderBgColor)
                    Next i

                ' Unknown groups leave before the sort highlight is applied, so nothing in the
                ' header changes.
                Case Else
                    Exit Sub
            End Select

            SetSortHeaderBgColor()

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    'SetSortHeaderBgColor
    Private Sub SetSortHeaderBgColor()
        ' Paints one header cell in the sort color, chosen by ranking type. For example,
        ' MainboardValue paints cell (1,11) and TfexVolume paints (1,9). This method never clears
        ' a previous highlight. When it runs through SetHeaderBgColor, the row was just reset, so
        ' the old cell is already back to the header color.
        Try
            Select Case m_RankingType
                ' Gainer/loser rankings on the mainboard-style boards, plus the swing types, sort
                ' by column 4.
                Case enumRankingType.MainboardGainer, enumRankingType.MainboardLoser, _
                    enumRankingType.ForeignGainer, enumRankingType.ForeignLoser, _
                    enumRankingType.MAIGainer, enumRankingType.MAILoser, _
                    enumRankingType.SwingForeign, enumRankingType.SwingMAI, enumRankingType.SwingMainboard, _
                    enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser, _
                    enumRankingType.DRGainer, enumRankingType.DRLoser, enumRankingType.ETFGainer, enumRankingType.ETFLoser

                    RefreshBgColor(1, 4, m_SortColumnColor)

                Case enumRankingType.MainboardValue, enumRankingType.ForeignValue, _
                    enumRankingType.MAIValue, _
                       enumRankingType.DerivativeValue, enumRankingType.DRValue, enumRankingType.ETFValue
                    RefreshBgColor(1, 11, m_SortColumnColor)

                Case enumRankingType.MainboardVolume, enumRankingType.ForeignVolume, _
                    enumRankingType.MAIVolume, enumRankingType.DerivativeVolume, enumRankingType.DRVolume, enumRankingType.ETFVolume
                    RefreshBgColor(1, 10, m_SortColumnColor)

                ' Impact rankings sort by column 2, the same column SetValueColor colors as a
                ' value for the impact group.
                Case enumRankingType.ImpactLoser, enumRankingType.ImpactGainer
                    RefreshBgColor(1, 2, m_SortColumnColor)

                ' In the Tfex layout, gainer/loser uses column 4, volume 9, value 10 and open
                ' interest 11, for futures, options and single stocks alike.
                Case enumRankingType.TfexGainer, enumRankingType.TfexLoser, _
                     enumRankingType.TfexGainer_Option, enumRankingType.TfexLoser_Option, _
                     enumRankingType.TfexGainer_SingleStk, enumRankingType.TfexLoser_SingleStk
                    RefreshBgColor(1, 4, m_SortColumnColor)

                Case enumRankingType.TfexVolume, enumRankingType.TfexVolume_Option, _
                     enumRankingType.TfexVolume_SingleStk
                    RefreshBgColor(1, 9, m_SortColumnColor)

                Case enumRankingType.TfexValue, enumRankingType.TfexValue_Option, _
                     enumRankingType.TfexValue_SingleStk
                    RefreshBgColor(1, 10, m_SortColumnColor)

                Case enumRankingType.TfexOpenInt, enumRankingType.TfexOpenInt_Option, _
                     enumRankingType.TfexOpenInt_SingleStk
                    RefreshBgColor(1, 11, m_SortColumnColor)
                Case enumRankingType.ProjectOpenGainer, enumRankingType.ProjectOpenLoser
                    RefreshBgColor(1, 4, m_SortColumnColor)

                ' Types not listed paint no sort cell.
                Case Else
            End Select

        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub

    'SetGroupRanking()
    Private Sub SetGroupRanking()

        ' Maps each ranking type to the layout group that drives all the column numbers below. A
        ' type not listed here leaves RankingGroup at its previous value.
        Select Case m_RankingType
            ' Derivative, DR and ETF rankings share the mainboard layout, so they get the same
            ' columns and formats.
            Case enumRankingType.MainboardVolume, enumRankingType.MainboardValue, enumRankingType.MainboardGainer, enumRankingType.MainboardLoser, _
                 enumRankingType.ForeignVolume, enumRankingType.ForeignValue, enumRankingType.ForeignGainer, enumRankingType.ForeignLoser, _
                 enumRankingType.MAIVolume, enumRankingType.MAIValue, enumRankingType.MAIGainer, enumRankingType.MAILoser, _
                  enumRankingType.DerivativeVolume, enumRankingType.DerivativeValue, enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser, _
                  enumRankingType.DRVolume, enumRankingType.DRValue, enumRankingType.DRGainer, enumRankingType.DRLoser, _
                  enumRankingType.ETFVolume, enumRankingType.ETFValue, enumRankingType.ETFGainer, enumRankingType.ETFLoser
                RankingGroup = enumRankingGroup.GroupMainboard
            Case enumRankingType.ImpactGainer, enumRankingType.ImpactLoser
                RankingGroup = enumRankingGroup.GroupImpact
            Case enumRankingType.TfexGainer, enumRankingType.TfexLoser, enumRankingType.TfexVolume, enumRankingType.TfexValue, enumRankingType.TfexOpenInt, _
                 enumRankingType.TfexGainer_Option, enumRankingType.TfexLoser_Option, enumRankingType.TfexVolume_Option, enumRankingType.TfexValue_Option, enumRankingType.TfexOpenInt_Option, _
            enumRankingType.TfexGainer_SingleStk, enumRankingType.TfexLoser_SingleStk, _
            enumRankingType.TfexVolume_SingleStk, enumRankingType.TfexValue_SingleStk, _
            enumRankingType.TfexOpenInt_SingleStk
                RankingGroup = enumRankingGroup.GroupTfex
            Case enumRankingType.ProjectOpenGainer, enumRankingType.ProjectOpenLoser
                RankingGroup = enumRankingGroup.GroupPO
            Case enumRankingType.SwingForeign, enumRankingType.SwingMAI, enumRankingType.SwingMainboard
                RankingGroup = enumRankingGroup.GroupSwing
        End Select
    End Sub

    'SetFontName
    Private Sub SetFontName()
        oGridList.FontName = m_FontName
    End Sub

    'SetFontSize
    Private Sub SetFontSize()
        oGridList.FontSize = m_FontSize
    End Sub

    'SetPrevColor
    Private Sub SetPrevColor()
        ' The column to color depends on the group: 9 for mainboard and swing, 5 for impact, 8 for
        ' Tfex. PO and unknown groups exit without coloring anything.
        Dim i As Byte
        Dim byteCol As Byte

        Select Case RankingGroup
            Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupSwing
                byteCol = 9
            Case enumRankingGroup.GroupImpact
                byteCol = 5
            Case enumRankingGroup.GroupTfex
                byteCol = 8
            Case enumRankingGroup.GroupPO
                Exit Sub
            Case Else
                Exit Sub
        End Select

        ' Rows 2 through oGridList.Rows are data rows; row 1, the header, keeps its header color.
        For i = 2 To oGridList.Rows
            RefreshFontColor(i, byteCol, m_PrevColor)
        Next i

    End Sub

    ''' <summary>
    ''' Mainboard, impact and swing groups color column 10. Tfex colors columns 9 and 11, its volume
    ''' and open-interest sort columns. PO colors column 7.
    ''' </summary>
    Private Sub SetVolumeColor()
        Dim i As Byte
        Select Case RankingGroup
            Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupImpact, enumRankingGroup.GroupSwing
                For i = 2 To oGridList.Rows
                    RefreshFontColor(i, 10, m_VolumeColor)
                Next i
            Case enumRankingGroup.GroupTfex
                For i = 2 To oGridList.Rows
                    RefreshFontColor(i, 9, m_VolumeColor)
                    RefreshFontColor(i, 11, m_VolumeColor)
                Next i
            Case enumRankingGroup.GroupPO
                For i = 2 To oGridList.Rows
                    RefreshFontColor(i, 7, m_VolumeColor)
                Next i
            Case Else
                'Do Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Only for the mainboard group and only while DisplayVolume is True: each BoardLot in the
    ''' shared ListMainboard is replaced in place by 1 divided by itself. For example, a stored 100
    ''' becomes 1/100. The list is changed directly rather than copied.
    ''' </summary>
    Private Sub SetBoardLot()
        Select Case RankingGroup
            Case enumRankingGroup.GroupMainboard
                For Each Data As clsMainboard In oList.ListMainboard
                    If m_DisplayVolume = True Then
                        Data.BoardLot = 1 / Data.BoardLot
                    End If
                Next

        End Select
    End Sub
    ''' <summary>
    ''' Value-style columns by group: 5 and 11 for mainboard and swing; 2, 9 and 11 for impact; 10
    ''' for Tfex. PO is skipped.
    ''' </summary>
    Private Sub SetValueColor()
        Dim i As Byte
        Select Case RankingGroup
            Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupSwing
                For i = 2 To oGridList.Rows
                    RefreshFontColor(i, 5, m_ValueColor)
                    RefreshFontColor(i, 11, m_ValueColor)
                Next i
            Case enumRankingGroup.GroupImpact
                For i = 2 To oGridList.Rows
                    RefreshFontColor(i, 2, m_ValueColor)
                    RefreshFontColor(i, 9, m_ValueColor)
                    RefreshFontColor(i, 11, m_ValueColor)
                Next i
            Case enumRankingGroup.GroupTfex
                For i = 2 To oGridList.Rows
                    RefreshFontColor(i, 10, m_ValueColor)
                Next i
            Case enumRankingGroup.GroupPO
                Exit Sub
            Case Else
                'Do Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Colors column 8 in every group with no group check. In the Tfex group this is the same
    ''' column SetPrevColor uses, so whichever of the two runs last decides that column's color.
    ''' </summary>
    Private Sub SetDateTimeColor()
        Dim i As Byte

        For i = 2 To oGridList.Rows
            RefreshFontColor(i, 8, m_DateTimeColor)
        Next i

    End Sub

    ''' <summary>
    ''' Sets per-cell .NET numeric format strings for data rows, indexed by enumColumn, and then
    ''' repaints. For example, "#,##0.00" shows 1234.5 as 1,234.50 and "#,##0" shows it rounded with
    ''' no decimals.
    ''' </summary>
    Private Sub SetFormatString()
        Dim i As Byte
        Try
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupSwing
                    For i = 2 To oGridList.Rows
                        With oGridList
                            .FormatStringMatrix(i, enumColumn.Value) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.Price) = "#,##0.00"
                            ' Swing rankings show the change from previous with three decimals;
                            ' the other mainboard-layout boards use two.
                            If RankingGroup = enumRankingGroup.GroupSwing Then
                                .FormatStringMatrix(i, enumColumn.ChgPrev) = "#,##0.000"
                            Else
                                .FormatStringMatrix(i, enumColumn.ChgPrev) = "#,##0.00"
                            End If
                            ' The percent change gets four decimals in the mainboard layout, but
                            ' only two in the impact layout below.
                            .FormatStringMatrix(i, enumColumn.UpDownPercent) = "#,##0.0000"
                            .FormatStringMatrix(i, enumColumn.Open) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.High) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.Low) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.Prev) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.Volume) = "#,##0"
                            .FormatStringMatrix(i, enumColumn.ValueUSD) = "#,##0"
                        End With
                    Next i
                Case enumRankingGroup.GroupImpact
                    For i = 2 To oGridList.Rows
                        With oGridList
                            ' For the impact group, Value and BidingPrice use four decimals, while
                            ' volumes are shown as whole numbers.
                            .FormatStringMatrix(i, enumColumn.Value) = "#,##0.0000"
                            .FormatStringMatrix(i, enumColumn.Price) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.ChgPrev) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.UpDownPercent) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.Open) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.High) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.Low) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.Close) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.BidingPrice) = "#,##0.0000"
                            .FormatStringMatrix(i, enumColumn.Sharevolume) = "#,##0"
                            .FormatStringMatrix(i, enumColumn.Volume) = "#,##0"
                        End With
                    Next i
                Case enumRankingGroup.GroupTfex
                    ' Within the Tfex group only the option ranking types get format strings here.
                    ' Futures and single-stock Tfex rankings keep whatever formats the grid
                    ' already holds.
                    If m_RankingType = enumRankingType.TfexOpenInt_Option OrElse _
                       m_RankingType = enumRankingType.TfexValue_Option OrElse _
                       m_RankingType = enumRankingType.TfexVolume_Option OrElse _
                       m_RankingType = enumRankingType.TfexGainer_Option OrElse _
                       m_RankingType = enumRankingType.TfexLoser_Option Then
                        For i = 2 To oGridList.Rows
                            With oGridList
                                .FormatStringMatrix(i, enumColumn.Price) = "#,##0.00"
                                .FormatStringMatrix(i, enumColumn.ChgPrev) = "#,##0.00"
                                .FormatStringMatrix(i, enumColumn.UpDownPercent) = "#,##0.00"
                                .FormatStringMatrix(i, enumColumn.Open) = "#,##0.00"
                                .FormatStringMatrix(i, enumColumn.High) = "#,##0.00"
                                .FormatStringMatrix(i, enumColumn.Low) = "#,##0.00"
                                .FormatStringMatrix(i, enumColumn.Close) = "#,##0.00"
                                .FormatStringMatrix(i, enumColumn.Volume) = "#,##0"
                                .FormatStringMatrix(i, enumColumn.OpenInt) = "#,##0"
                            End With
                        Next i
                    End If

                ' The PO group formats only the open, high, low, close and previous prices.
                Case enumRankingGroup.GroupPO
                    For i = 2 To oGridList.Rows
                        With oGridList
                            .FormatStringMatrix(i, enumColumn.Open) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.High) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.Low) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.Close) = "#,##0.00"
                            .FormatStringMatrix(i, enumColumn.Prev) = "#,##0.00"
                        End With
                    Next i
            End Select
            ' Repaints even if the control has not loaded yet, because this method does not check
            ' bLoaded.
            PictureBox1.Refresh()
        Catch ex As Exception
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString(), ex)
        End Try
    End Sub


#End Region

End Class
