' Exposes the scan control's settings as properties over private backing fields, and keeps the
' grid drawing object oGridlist, the picture box it paints into and the web service clients in
' step with them. Most properties only store a value. The color and font properties skip equal
' values, and push a change into oGridlist through a small Set helper and repaint PictureBox1 only
' once bLoaded is true; before that they only store the value. The connection settings are
' forwarded to the main ws client and to whichever of the three further service clients exist at
' the moment of the call. SetPeriod rebuilds the saved period list and its colon-joined string
' from the current conditions.
Imports System.Text
Partial Public Class wcTotalScan
    Inherits System.Windows.Forms.UserControl


#Region "NewProperty"

    ''' <summary>
    ''' Get and Set pass the dictionary reference itself, so a caller that changes the returned
    ''' dictionary changes the control's own favorites.
    ''' </summary>
    Property MyFavorite() As Dictionary(Of String, String)
        Get
            Return dictMyFavorite
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            dictMyFavorite = value
        End Set
    End Property

    ''' <summary>
    ''' A different color is stored, and then reapplied through SetNormalColor and repainted only
    ''' after loading. Before bLoaded is set, storing the field is the only effect.
    ''' </summary>
    Property NormalColor As Color
        Get
            Return oNormalColor
        End Get
        Set(value As Color)
            ' The equality check avoids reapplying colors and redrawing the whole picture box when
            ' the same color is assigned again.
            If oNormalColor <> value Then
                oNormalColor = value
                If bLoaded Then
                    SetNormalColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' This and the following flags and names up to SavePeriod only store the value. Setting them
    ''' applies, refreshes or validates nothing.
    ''' </summary>
    Property IsSupportSETTHSIChangeName As Boolean
        Get
            Return bIsSupportSETTHSIChangeName
        End Get
        Set(value As Boolean)
            bIsSupportSETTHSIChangeName = value
        End Set
    End Property

    Property IsSupportSET50FF As Boolean
        Get
            Return bIsSupportSET50FF
        End Get
        Set(value As Boolean)
            bIsSupportSET50FF = value
        End Set
    End Property

    Property IsSupportSET100FF As Boolean
        Get
            Return bIsSupportSET100FF
        End Get
        Set(value As Boolean)
            bIsSupportSET100FF = value
        End Set
    End Property

    Property SETTHSIUseName() As String
        Get
            Return strSETTHSIUseName
        End Get
        Set(ByVal value As String)
            strSETTHSIUseName = value
        End Set
    End Property

    Property SET50FFUseName() As String
        Get
            Return strSET50FFUseName
        End Get
        Set(ByVal value As String)
            strSET50FFUseName = value
        End Set
    End Property

    Property SET100FFUseName() As String
        Get
            Return strSET100FFUseName
        End Get
        Set(ByVal value As String)
            strSET100FFUseName = value
        End Set
    End Property

    Property AllowUseFavorite() As Boolean
        Get
            Return bAllowUseFavorite
        End Get
        Set(ByVal value As Boolean)
            bAllowUseFavorite = value
        End Set
    End Property

    Property UserId() As String
        Get
            Return strUserId
        End Get
        Set(ByVal value As String)
            strUserId = value
        End Set
    End Property

    Property AllowUseElement4() As Boolean
        Get
            Return bAllowUseElement4
        End Get
        Set(ByVal value As Boolean)
            bAllowUseElement4 = value
        End Set
    End Property

    Property CurMyFavorite() As String
        Get
            Return strCurMyFavorite
        End Get
        Set(ByVal value As String)
            strCurMyFavorite = value
        End Set
    End Property

    Property SupportTfex() As Boolean
        Get
            Return bSupportTfex
        End Get
        Set(ByVal value As Boolean)
            bSupportTfex = value
        End Set
    End Property

    Property SupportSmartRanking() As Boolean
        Get
            Return bSupportSmartRanking
        End Get
        Set(ByVal value As Boolean)
            bSupportSmartRanking = value
        End Set
    End Property

    Property IsCloud() As Boolean
        Get
            Return bIsCloud
        End Get
        Set(ByVal value As Boolean)
            bIsCloud = value
        End Set
    End Property

    Property SavePeriod() As String
        Get
            Return strSavePeriod
        End Get
        Set(ByVal value As String)
            strSavePeriod = value
        End Set
    End Property

    ''' <summary>
    ''' Lets outside code raise the control's OpenHelpOnline event. If no handler is attached,
    ''' RaiseEvent does nothing.
    ''' </summary>
    Public Sub ClickOpenHelpOnline()
        RaiseEvent OpenHelpOnline()
    End Sub

    Property IsFirst() As Boolean
        Get
            Return bIsFirst
        End Get
        Set(ByVal value As Boolean)
            bIsFirst = value
        End Set
    End Property

    Property DefaultCriteria() As String
        Get
            Return strDefaultCriteria
        End Get
        Set(ByVal value As String)
            strDefaultCriteria = value
        End Set
    End Property

    Property SaveCriteria() As String
        Get
            Return strSaveCriteria
        End Get
        Set(ByVal value As String)
            strSaveCriteria = value
        End Set
    End Property

    Property PeriodTechnical() As String
        Get
            Return strPeriodTechnical
        End Get
        Set(ByVal value As String)
            strPeriodTechnical = value
        End Set
    End Property

    ''' <summary>
    ''' The setter only reassigns the tscmbProfile field; nothing here inserts the new combo into a
    ''' tool strip or removes the old one.
    ''' </summary>
    Property ComboBoxProfile() As ToolStripComboBox
        Get
            Return tscmbProfile
        End Get
        Set(ByVal value As ToolStripComboBox)
            tscmbProfile = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the live criteria dictionary rather than a copy, so edits through this property act
    ''' directly on the control's criteria.
    ''' </summary>
    Property Criteria() As Dictionary(Of String, clsCriteria)
        Get
            Return dictCriteria
        End Get
        Set(ByVal value As Dictionary(Of String, clsCriteria))
            dictCriteria = value
        End Set
    End Property

    ''' <summary>
    ''' As with ComboBoxProfile, assigning here only replaces the field reference.
    ''' </summary>
    Property ToolStripTopMenu() As ToolStrip
        Get
            Return tsTopMenu
        End Get
        Set(ByVal value As ToolStrip)
            tsTopMenu = value
        End Set
    End Property

    Property ValueColor As Color
        Get
            Return oValueColor
        End Get
        Set(value As Color)
            If oValueColor <> value Then
                oValueColor = value
                If bLoaded Then
                    SetValueColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' For this and the following string properties the inequality test guards only a field
    ''' assignment, so the result is the same as an unconditional set. Nothing is redrawn.
    ''' </summary>
    Property TechDisplay() As String
        Get
            Return strTechDisplay
        End Get
        Set(ByVal value As String)
            If strTechDisplay <> value Then
                strTechDisplay = value
            End If
        End Set
    End Property

    Property ValueDisplay() As String
        Get
            Return strValueDisplay
        End Get
        Set(ByVal value As String)
            If strValueDisplay <> value Then
                strValueDisplay = value
            End If
        End Set
    End Property

    Property MixedDisplay() As String
        Get
            Return strMixedDisplay
        End Get
        Set(ByVal value As String)
            If strMixedDisplay <> value Then
                strMixedDisplay = value
            End If
        End Set
    End Property

    Property FundDisplay() As String
        Get
            Return strFundDisplay
        End Get
        Set(ByVal value As String)
            If strFundDisplay <> value Then
                strFundDisplay = value
            End If
        End Set
    End Property

    Property FieldsIndex() As String
        Get
            Return strFieldsIndex
        End Get
        Set(ByVal value As String)
            If strFieldsIndex <> value Then
                strFieldsIndex = value
            End If
        End Set
    End Property

    Property Condition() As String
        Get
            Return strCondition
        End Get
        Set(ByVal value As String)
            If strCondition <> value Then
                strCondition = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' SelectedFields and Conditions are separate fields from Condition and FieldsIndex, and
    ''' setting one does not update the others.
    ''' </summary>
    Property SelectedFields() As String
        Get
            Return strSelectedFields
        End Get
        Set(ByVal value As String)
            If strSelectedFields <> value Then
                strSelectedFields = value
            End If
        End Set
    End Property
    Property Conditions() As String
        Get
            Return strConditions
        End Get
        Set(ByVal value As String)
            If strConditions <> value Then
                strConditions = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stores the enum value with the same guard as the string properties and triggers no reload of
    ''' symbols.
    ''' </summary>
    Property SymbolType() As enumSymbolType
        Get
            Return eSymbolType
        End Get
        Set(ByVal value As enumSymbolType)
            If eSymbolType <> value Then
                eSymbolType = value
            End If
        End Set
    End Property

    Property SubSymbolType() As String
        Get
            Return strSubSymbolType
        End Get
        Set(ByVal value As String)
            If strSubSymbolType <> value Then
                strSubSymbolType = value
            End If
        End Set
    End Property

    Property Sector() As String
        Get
            Return strSector
        End Get
        Set(ByVal value As String)
            If strSector <> value Then
                strSector = value
            End If
        End Set
    End Property

    Property Industry() As String
        Get
            Return strIndustry
        End Get
        Set(ByVal value As String)
            If strIndustry <> value Then
                strIndustry = value
            End If
        End Set
    End Property

    Property ListOfIndustry() As String
        Get
            Return strListOfIndustry
        End Get
        Set(ByVal value As String)
            If strListOfIndustry <> value Then
                strListOfIndustry = value
            End If
        End Set
    End Property

    Property ListOfSectors() As String
        Get
            Return strListOfSectors
        End Get
        Set(ByVal value As String)
            If strListOfSectors <> value Then
                strListOfSectors = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' On a changed URL the main ws client is updated without a null check, so ws must exist before
    ''' Url is assigned. The three other clients are updated only if already created. Assigning the
    ''' same URL again returns early, so a client created after the last change does not receive it
    ''' through this property.
    ''' </summary>
    Property Url() As String
        Get
            Return strUrl
        End Get
        Set(ByVal value As String)
            If strUrl <> value Then
                strUrl = value
                ws.Url = strUrl

                If wsSpecialSymbolGroup IsNot Nothing Then
                    wsSpecialSymbolGroup.Url = strUrl
                End If

                If wsGetParameter IsNot Nothing Then
                    wsGetParameter.Url = strUrl
                End If

                If wsGetIndicatorChangedName IsNot Nothing Then
                    wsGetIndicatorChangedName.Url = strUrl
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Write-only with no equality check, so every assignment is forwarded to ws and to each of the
    ''' three other clients that is not Nothing at that moment. A client created later keeps its own
    ''' proxy.
    ''' </summary>
    WriteOnly Property SetIProxy As Net.WebProxy
        Set(ByVal value As Net.WebProxy)
            ws.Proxy = value

            If wsSpecialSymbolGroup IsNot Nothing Then
                wsSpecialSymbolGroup.Proxy = value
            End If

            If wsGetParameter IsNot Nothing Then
                wsGetParameter.Proxy = value
            End If

            If wsGetIndicatorChangedName IsNot Nothing Then
                wsGetIndicatorChangedName.Proxy = value
            End If


        End Set
    End Property

    ''' <summary>
    ''' The integer is passed unchanged to each client's Timeout with no range check. Zero or
    ''' negative values reach the clients as given.
    ''' </summary>
    WriteOnly Property SetMyTimeOut As Integer
        Set(ByVal value As Integer)
            ws.Timeout = value

            If wsSpecialSymbolGroup IsNot Nothing Then
                wsSpecialSymbolGroup.Timeout = value
            End If

            If wsGetParameter IsNot Nothing Then
                wsGetParameter.Timeout = value
            End If

            If wsGetIndicatorChangedName IsNot Nothing Then
                wsGetIndicatorChangedName.Timeout = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Forwards the keep-alive flag to the MyKeepAlive member of the same set of clients, in the
    ''' same order and with the same null guards as the other connection setters.
    ''' </summary>
    WriteOnly Property SetMyKeepAlive As Boolean
        Set(ByVal value As Boolean)
            ws.MyKeepAlive = value

            If wsSpecialSymbolGroup IsNot Nothing Then
                wsSpecialSymbolGroup.MyKeepAlive = value
            End If

            If wsGetParameter IsNot Nothing Then
                wsGetParameter.MyKeepAlive = value
            End If

            If wsGetIndicatorChangedName IsNot Nothing Then
                wsGetIndicatorChangedName.MyKeepAlive = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Applies one SOAP protocol version to every existing client, so all of them talk to the
    ''' service with the same protocol.
    ''' </summary>
    WriteOnly Property SetMySoapVersion As Web.Services.Protocols.SoapProtocolVersion
        Set(ByVal value As Web.Services.Protocols.SoapProtocolVersion)
            ws.SoapVersion = value

            If wsSpecialSymbolGroup IsNot Nothing Then
                wsSpecialSymbolGroup.SoapVersion = value
            End If

            If wsGetParameter IsNot Nothing Then
                wsGetParameter.SoapVersion = value
            End If

            If wsGetIndicatorChangedName IsNot Nothing Then
                wsGetIndicatorChangedName.SoapVersion = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Version object is handed to each client's MyHttpVersion as is; this setter makes no null
    ''' check on value.
    ''' </summary>
    WriteOnly Property SetMyHttpVersion As Version
        Set(ByVal value As Version)
            ws.MyHttpVersion = value

            If wsSpecialSymbolGroup IsNot Nothing Then
                wsSpecialSymbolGroup.MyHttpVersion = value
            End If

            If wsGetParameter IsNot Nothing Then
                wsGetParameter.MyHttpVersion = value
            End If

            If wsGetIndicatorChangedName IsNot Nothing Then
                wsGetIndicatorChangedName.MyHttpVersion = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The key is only stored here; this code does not forward it to any service client.
    ''' </summary>
    Property KeyAuth() As String
        Get
            Return strKeyAuth
        End Get
        Set(ByVal value As String)
            If strKeyAuth <> value Then
                strKeyAuth = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A changed font name is applied to the grid first. Column minimum widths are then recomputed,
    ''' the picture box is resized, and the box is repainted last, so the final paint uses the new
    ''' font and size. Before loading only the name is stored.
    ''' </summary>
    Property FontName() As String
        Get
            Return strFontName
        End Get
        Set(ByVal value As String)
            If strFontName <> value Then
                strFontName = value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the same font, width, resize, repaint path as FontName. There is no range check, so
    ''' zero or negative sizes are passed on to oGridlist.FontSize.
    ''' </summary>
    Property FontSize As Integer
        Get
            Return intFontSize
        End Get
        Set(value As Integer)
            If intFontSize <> value Then
                intFontSize = value
                If bLoaded Then
                    SetFont()
                    SetMinColumnWidth()
                    ResizePictureBox()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like the other color properties, the grid lines change only after load, through
    ''' SetGridColor, followed by a full repaint.
    ''' </summary>
    Property GridColor As Color
        Get
            Return oGridColor
        End Get
        Set(value As Color)
            If oGridColor <> value Then
                oGridColor = value
                If bLoaded Then
                    SetGridColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Property BgColor As Color
        Get
            Return oBgColor
        End Get
        Set(value As Color)
            If oBgColor <> value Then
                oBgColor = value
                If bLoaded Then
                    SetBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' This flag and IsSupportDRxGroup are independent plain switches with no side effects.
    ''' </summary>
    Property IsSupportDRGroup As Boolean
        Get
            Return bIsSupportDRGroup
        End Get
        Set(value As Boolean)
            bIsSupportDRGroup = value
        End Set
    End Property

    Property IsSupportDRxGroup As Boolean
        Get
            Return bIsSupportDRxGroup
        End Get
        Set(value As Boolean)
            bIsSupportDRxGroup = value
        End Set
    End Property

    ''' <summary>
    ''' Recolors only the header row, through SetHeaderBgColor, once loaded.
    ''' </summary>
    Property HeaderBgColor As Color
        Get
            Return oHeaderBgColor
        End Get
        Set(value As Color)
            If oHeaderBgColor <> value Then
                oHeaderBgColor = value
                If bLoaded Then
                    SetHeaderBgColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The header text color also drives oGridlist.PolygonColor; see SetFontHeaderColor.
    ''' </summary>
    Property FontHeaderColor As Color
        Get
            Return oFontHeaderColor
        End Get
        Set(value As Color)
            If oFontHeaderColor <> value Then
                oFontHeaderColor = value
                If bLoaded Then
                    SetFontHeaderColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other colors, the sort color is pushed to oGridlist whenever the grid object
    ''' exists, even before load. Only the repaint waits for bLoaded, so a grid created before
    ''' loading already carries the current sort color.
    ''' </summary>
    Property SortHeaderBgColor As Color
        Get
            Return oSortHeaderBgColor
        End Get
        Set(value As Color)
            If oSortHeaderBgColor <> value Then
                oSortHeaderBgColor = value
                If oGridlist IsNot Nothing Then
                    oGridlist.SortColor = oSortHeaderBgColor
                End If
                If bLoaded Then
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    Property PrevColor As Color
        Get
            Return oPrevColor
        End Get
        Set(value As Color)
            If oPrevColor <> value Then
                oPrevColor = value
                If bLoaded Then
                    SetPrevColor()
                    PictureBox1.Refresh()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The flash color reaches oGridlist only when loaded and the grid exists, and no repaint is
    ''' done. A color set before load stays only in oFlashColor.
    ''' </summary>
    Property FlashColor As Color
        Get
            Return oFlashColor
        End Get
        Set(value As Color)
            If oFlashColor <> value Then
                oFlashColor = value
                If bLoaded Then
                    If oGridlist IsNot Nothing Then
                        oGridlist.FlashColor = oFlashColor
                    End If
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exposes the drawing surface so callers can attach handlers or read its size. There is no
    ''' setter, so the control keeps ownership of PictureBox1.
    ''' </summary>
    ReadOnly Property PictureBox As PictureBox
        Get
            Return PictureBox1
        End Get
    End Property

    ''' <summary>
    ''' Flash and ToolTip only store the flag; nothing here starts flashing, changes tooltips or
    ''' repaints.
    ''' </summary>
    Property Flash As Boolean
        Get
            Return bFlash
        End Get
        Set(value As Boolean)
            If bFlash <> value Then
                bFlash = value
            End If
        End Set
    End Property

    Property ToolTip As Boolean
        Get
            Return bToolTip
        End Get
        Set(value As Boolean)
            If bToolTip <> value Then
                bToolTip = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Row 0 is treated as the header row. Columns run from 1 to Cols inclusive, so column 0 keeps
    ''' its color; with Cols = 3, cells (0,1), (0,2) and (0,3) are set. Any exception, including a
    ''' missing oGridlist, is logged under the declaring class name and swallowed.
    ''' </summary>
    Private Sub SetHeaderBgColor()
        Try
            For intCol As Integer = 1 To oGridlist.Cols
                oGridlist.BackColorMatrix(0, intCol) = oHeaderBgColor
            Next
        Catch ex As Exception
            ' GetCurrentMethod.DeclaringType yields the class, so the log entry names wcTotalScan
            ' rather than this method; the exception itself carries the detail.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the grid's PolygonColor to the header font color first, then the fore color of header
    ''' cells 1 to Cols in row 0. An exception partway leaves the earlier assignments in place.
    ''' </summary>
    Private Sub SetFontHeaderColor()
        Try
            oGridlist.PolygonColor = oFontHeaderColor
            For intCol As Integer = 1 To oGridlist.Cols
                oGridlist.ForeColorMatrix(0, intCol) = oFontHeaderColor
            Next
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Name and size are assigned separately, so if the size assignment throws, the grid keeps the
    ''' new name with the old size, and the error is only logged.
    ''' </summary>
    Private Sub SetFont()
        Try
            oGridlist.FontName = strFontName
            oGridlist.FontSize = intFontSize
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The picture box gets the same back color as the grid, so any area the grid does not paint
    ''' matches the grid background.
    ''' </summary>
    Private Sub SetBgColor()
        Try
            oGridlist.BackColor = oBgColor
            PictureBox1.BackColor = oBgColor
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds both forms of the saved periods from oConditions.Conditions in their enumeration
    ''' order. For conditions with periods D and W, the list becomes D, W and the builder produces
    ''' "D:W:", with a trailing colon after every entry. With no conditions the list is empty and
    ''' the string stays "". Errors are logged and leave the values as far as they got.
    ''' </summary>
    Public Sub SetPeriod()
        Dim sb As New StringBuilder
        Try
            ' Clearing first keeps the list and string in step with the current conditions;
            ' without it, periods from earlier calls would accumulate.
            Me.oSavePeriod.Clear()
            ' Resetting the string here means a failure in the loop leaves SavePeriod empty rather
            ' than holding the previous value.
            Me.SavePeriod = ""
            For Each oCondition As clsCondition In Me.oConditions.Conditions
                Me.oSavePeriod.Add(oCondition.Period)
                With sb
                    .Append(oCondition.Period).Append(":")
                End With
            Next

            ' The joined text goes through the SavePeriod property, whose setter simply stores it,
            ' before being passed to NormalizeString.
            Me.SavePeriod = sb.ToString
            NormalizeString(Me.SavePeriod)
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

#End Region

#Region "Web Service"


    ''' <summary>
    ''' Declared WithEvents so event handlers can be bound with Handles. These clients can be
    ''' Nothing, which is why every connection setter checks them while using ws directly.
    ''' </summary>
    Private WithEvents wsSpecialSymbolGroup As TorneRel.Libraries.WebService.wsRef.Service


    ''' <summary>
    ''' These two clients receive the same URL, proxy, timeout, keep-alive, SOAP and HTTP settings
    ''' as wsSpecialSymbolGroup whenever they exist at the time of the assignment.
    ''' </summary>
    Private WithEvents wsGetParameter As TorneRel.Libraries.WebService.wsRef.Service
    Private WithEvents wsGetIndicatorChangedName As TorneRel.Libraries.WebService.wsRef.Service

#End Region
End Class
