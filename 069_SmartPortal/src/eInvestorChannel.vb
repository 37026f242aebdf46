''' <summary>
''' Hosts a web browser control inside a portal module and sets it up from the permission data for
''' one feature. Assigning a Controller calls LoadTemplate when Authorize is true. LoadTemplate
''' reads the URL parameter into the control and then loads it, so NewControl must already have
''' created the control. The module receives the control's events: activation, links opening in a
''' new window, error messages, title changes and close requests.
''' </summary>
Public Class eInvestorChannel
    Private bLoaded As Boolean

    Friend WithEvents wcEInestorChannel As TorneRel.Windows.Forms.eInvestorChanel.wceInvestorchanel

    Public Overrides Sub NewControl()
        Try
            With Me
                ' The Nothing check makes repeat calls harmless: only the first call creates, adds
                ' and docks the control.
                If wcEInestorChannel Is Nothing Then
                    .wcEInestorChannel = New TorneRel.Windows.Forms.eInvestorChanel.wceInvestorchanel
                    .wcEInestorChannel.Name = "wcEInvestorChannel"
                    .AddControl(wcEInestorChannel)
                    Me.wcEInestorChannel.Dock = DockStyle.Fill
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    <Xml.Serialization.XmlIgnore()> _
    Public Overrides Property Controller() As ModuleController
        Get
            Return MyBase.Controller
        End Get
        Set(ByVal value As ModuleController)
            MyBase.Controller = value
            ' The template loads on each assignment while Authorize is true, and never for an
            ' unauthorized module.
            If Authorize = True Then
                LoadTemplate()
            End If
        End Set
    End Property

    Public Overrides Sub LoadTemplate()
        Try
            ' The Url must be set before LoadControl so that the configured address is opened; if
            ' NewControl has not run, the call fails and the empty Catch hides it.
            InitialParam()
            wcEInestorChannel.LoadControl()
        Catch ex As Exception
        Finally
        End Try

    End Sub

    Public Overrides Sub RefreshProperties()

    End Sub

    Public Overrides Sub UpdateColor()

    End Sub

    Protected Overrides Sub AddContextMenu()

    End Sub

    Public Overrides Sub UpdateAutoComplete()

    End Sub

    Public Overrides Sub UpdateFlash()

    End Sub

    Private Sub InitialParam()
        Try

            If dictPermission.ContainsKey(FeatureType.EfinanceThaiTV) Then
                Dim m = dictPermission(FeatureType.EfinanceThaiTV)
                If Not m Is Nothing Then
                    For Each p As clsParameters In m.ParamList
                        ' Names match after trimming and upper-casing. A blank or Nothing value
                        ' leaves the current Url unchanged, and the value is lower-cased before
                        ' Decode.
                        Select Case p.Name.Trim.ToUpper
                            Case "TEXT_EINVESTOR_URL"
                                If (Not p.Value Is Nothing) AndAlso p.Value.Trim <> "" Then
                                    Me.wcEInestorChannel.Url = Decode(p.Value.Trim.ToLower)
                                End If
                            Case Else
                        End Select
                    Next
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub wcEInestorChannel_Activated() Handles wcEInestorChannel.Activated
        MyBase.Active()
    End Sub

    Private Sub wcEInestorChannel_NewWindow(ByVal strUrl As String, ByVal strUrlContext As String) Handles wcEInestorChannel.NewWindow
        Try

            DetectOpenLinkUrl(strUrl)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub wcEInestorChannel_SendErrorMsg(ByVal SubName As String, ByVal ErrorMsg As String) Handles wcEInestorChannel.SendErrorMsg
        Me.SendErrorMsg(SubName, ErrorMsg)
    End Sub

    Private Sub eInvestorChannel_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        bLoaded = True
    End Sub

    Private Sub wcEInestorChannel_TitleDocChanged(ByVal Str As String) Handles wcEInestorChannel.TitleDocChanged
        If Not Controller Is Nothing Then
            ' Empty titles are skipped so that the stored WebTitle and the form caption are not
            ' blanked.
            If Str <> "" Then
                Controller.WebTitle = Str
                SetTextForm(Controller.WebTitle)
            End If
        End If
    End Sub

    Private Sub wcEInestorChannel_WantToClose() Handles wcEInestorChannel.WantToClose
        If Not Controller Is Nothing Then Me.Close()
    End Sub
End Class
