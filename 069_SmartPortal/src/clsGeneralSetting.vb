' Serializable bag of general application switches, most stored as "Y"/"N" strings rather than
' Booleans, plus the news-bar font and colour settings. The constructor adjusts the defaults: at
' EnumResolution.Mode1 it turns the news bar and banner bar off. It also copies the news-bar font
' size and name from MainFont when that object exists. Clone gives a shallow copy for editing.
Imports TorneRel.Libraries.Serialization

Public Class clsGeneralSetting
    Inherits SerializeProvider
    Public Flash As String = "Y"
    Public AutoComplete As String = "Y"
    Public DisplayVolume As String = "N"
    Public Tooltip As String = "Y"
    Public AlwaysSyncTemplateToServer As String = "Y"
    Public NewsBar As String = "N"
    Public HeightNewsBarBroker As Double = 170
    Public ResetNewsBar As Boolean = False
    Public AllNewsBar As String = "Y"
    Public BCSBar As String = "Y"
    Public BannerBar As String = "Y"
    Public QuickBar As String = "Y"
    Public StatusBar As String = "Y"
    Public FullScreen As String = "N"
    Public UseIE As String = "N"
    Public HotKey As String = "Y"
    Public ExcludeDW As String = "N"
    Public AutoRun As String = "N"
    Public doConvert As String = "N"
    Public DisplayIRInfo As String = "Y"
    Public DisplayFlashRealTime As String = "Y"
    Public AutoSave As String = "Y"
    ''' <summary>
    ''' clsQuickBarMenu tests this field with = "N", so any other text, not only "Y", counts as not
    ''' "N" there.
    ''' </summary>
    Public openWithSmartBrowser As String = "N"
    Public AlertWhenEmailHasBeenSend As String = "Y"
    Private m_FontSizeNewsBareFin As Integer = 10
    Private m_FontNameNewsBareFin As String = "TAHOMA"
    Private m_BgColorNewsBareFin As String = ""
    Private m_HotNewsColorNewsBar As String = ""
    Private m_FontNewsColoreFin As String = ""

    Public Property FontNewsColoreFin As String
        Set(value As String)
            ' Assigning only on change ends in the same state as a plain assignment; no event or
            ' flag records the change.
            If Me.m_FontNewsColoreFin <> value Then
                Me.m_FontNewsColoreFin = value
            End If
        End Set
        Get
            Return Me.m_FontNewsColoreFin
        End Get
    End Property

    Public Property HotNewsColorNewsBareFin As String
        Set(value As String)
            If Me.m_HotNewsColorNewsBar <> value Then
                Me.m_HotNewsColorNewsBar = value
            End If
        End Set
        Get
            Return Me.m_HotNewsColorNewsBar
        End Get
    End Property
    Public Property BgColorNewsBareFin As String
        Set(value As String)
            If Me.m_BgColorNewsBareFin <> value Then
                Me.m_BgColorNewsBareFin = value
            End If
        End Set
        Get
            Return Me.m_BgColorNewsBareFin
        End Get
    End Property
    Public Property FontSizeNewsBareFin As Integer
        Set(value As Integer)
            If Me.m_FontSizeNewsBareFin <> value Then
                Me.m_FontSizeNewsBareFin = value
            End If
        End Set
        Get
            Return Me.m_FontSizeNewsBareFin
        End Get
    End Property
    Public Property FontNameNewsBarefin As String
        Set(value As String)
            If Me.m_FontNameNewsBareFin <> value Then
                Me.m_FontNameNewsBareFin = value
            End If
        End Set
        Get
            Return Me.m_FontNameNewsBareFin
        End Get
    End Property
    Public Function Clone() As clsGeneralSetting
        Return CType(Me.MemberwiseClone(), clsGeneralSetting)
    End Function
    Sub New()
        ' A failure in IsResolution or in reading MainFont is swallowed, leaving whatever values
        ' were set before the throw.
        Try
            ' Mode1 forces NewsBar and BannerBar to "N"; NewsBar already defaults to "N", so only
            ' BannerBar actually changes.
            If (IsResolution() = EnumResolution.Mode1) Then
                Me.NewsBar = "N"
                Me.BannerBar = "N"
            End If
            ' Seeds the news-bar font from the global MainFont; when MainFont is Nothing, the 10 /
            ' "TAHOMA" defaults stay.
            If MainFont IsNot Nothing Then
                Me.m_FontSizeNewsBareFin = MainFont.FontSizeProperty
                Me.m_FontNameNewsBareFin = MainFont.FontNameProperty
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
