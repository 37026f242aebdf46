''' <summary>
''' Data holders for chart price styles, template revisions and a disposable queue, plus clsAuthen,
''' which decides which features are allowed from three lists of clsFeatures (main, window,
''' template) and shows or hides bound UI objects. An entry is allowed when its Result is "Y".
''' SetObjectRefToList binds a UI object to a feature entry. SetVisibleControlSmartPortal and
''' SetVisiblWindowClient then skip any entry with no bound object, so they only affect entries
''' bound beforehand.
''' </summary>
Public Class clsPriceStyle
    Public Enum PriceStyles
        Candle
        Line
        Bar
        OpenClose
        [CandleVolume]
        EquiVolume
        EquiVolumeShadow
        Kagi
        PointFigure
        Renko
        ThreeLineBreak
    End Enum
    Public UpColor As String
    Public DownColor As String
    Public NoChgColor As String
    Public UseCandleOutline As Boolean
    Public UpOutlineColor As String
    Public DownOutlineColor As String
    Public UpBgOutlineColor As String
    Public DownBgOutlineColor As String
    Public AllowCandleOutline As Boolean
    Public Weight As Integer
    Public Params As List(Of Double) = New List(Of Double)
    Public ChartPriceStyle As STOCKCHARTXLib.PriceStyle
    Public DependOnVolume As Boolean
    ''' <summary>
    ''' Stored as an Integer holding a PriceStyles value, defaulting to Candle (0).
    ''' </summary>
    Public Style As Integer = PriceStyles.Candle
    Public PriceStyleName As String
    Public AutoParameter As Boolean = False
End Class
Public Class clsTemplateRevision
    Public strTemplateVersion As String
    Public strChartVersion As String
    Public strConfigVersion As String
    Public strCreateTime As String
End Class
Public Class clsQueueData
    Inherits Queue
    Implements IDisposable

    Public Overrides Sub Enqueue(obj As Object)
        MyBase.Enqueue(obj)
    End Sub
#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Me.Clear()
            End If
        End If
        ' The flag is set even when disposing is False, so a later Dispose(True) will not clear
        ' the queue.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
Public Class clsAuthen
    Private _ListOfFeatureMain As List(Of clsFeatures) = New List(Of clsFeatures)
    Private _ListOfFeatureWindow As List(Of clsFeatures) = New List(Of clsFeatures)
    Private _ListOfFeatureTemplate As List(Of clsFeatures) = New List(Of clsFeatures)
    Property ListOfFeatureMain() As List(Of clsFeatures)
        Get
            Return _ListOfFeatureMain
        End Get
        Set(ByVal Value As List(Of clsFeatures))
            _ListOfFeatureMain = Value
        End Set
    End Property
    Property ListOfFeatureWindow() As List(Of clsFeatures)
        Get
            Return _ListOfFeatureWindow
        End Get
        Set(ByVal Value As List(Of clsFeatures))
            _ListOfFeatureWindow = Value
        End Set
    End Property
    Property ListOfFeatureTemplate() As List(Of clsFeatures)
        Get
            Return _ListOfFeatureTemplate
        End Get
        Set(ByVal Value As List(Of clsFeatures))
            _ListOfFeatureTemplate = Value
        End Set
    End Property
    ''' <summary>
    ''' The first window-list entry of the given type decides: True only when its Result is "Y". If
    ''' no entry matches, or the loop throws, the result is True, so an unlisted feature counts as
    ''' allowed; an empty list gives True.
    ''' </summary>
    Public Function ContainResultClient(Feature As FeatureType) As Boolean
        Try
            For Each featureObj As clsFeatures In ListOfFeatureWindow
                If featureObj.FeaturesType = Feature Then
                    If featureObj.Result = "Y" Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        Return True
    End Function
    ''' <summary>
    ''' The main list is searched before the window list, and only the first matching entry gets the
    ''' object. A type found in the main list leaves any window-list entry of that type unbound.
    ''' </summary>
    Public Sub SetObjectRefToList(sender As Object, Feature As FeatureType)
        Try
            For Each featureObj As clsFeatures In ListOfFeatureMain
                If featureObj.FeaturesType = Feature Then
                    featureObj.ObjectSmartPortal = sender
                    Exit Sub
                End If
            Next
            For Each featureObj As clsFeatures In ListOfFeatureWindow
                If featureObj.FeaturesType = Feature Then
                    featureObj.ObjectSmartPortal = sender
                    Exit Sub
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Only the first template entry of the given type is renamed, and a type with no entry is
    ''' ignored. ContainStandardTemplate later looks entries up by this name.
    ''' </summary>
    Public Sub SetNameToListTemplate(Name As String, Feature As FeatureType)
        For Each featureObj As clsFeatures In ListOfFeatureTemplate
            If featureObj.FeaturesType = Feature Then
                featureObj.Name = Name
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Matches on Name rather than type, and the first name match decides. An unknown name, or an
    ''' exception during the loop, returns True.
    ''' </summary>
    Public Function ContainStandardTemplate(NameTemplate As String) As Boolean
        Try
            For Each featureObj As clsFeatures In ListOfFeatureTemplate
                If featureObj.Name = NameTemplate Then
                    If featureObj.Result = "Y" Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        Return True
    End Function
    Public Sub SetVisibleControlSmartPortal()
        Try
            For Each F As clsFeatures In ListOfFeatureMain
                If F.ObjectSmartPortal IsNot Nothing Then
                    ' The broker news bar is shown or hidden by collapsing panel 2 of mdiPortal's
                    ' split container, not through the bound object's Visible property.
                    If F.FeaturesType = FeatureType.BrokerNewsBar Then
                        If F.Result = "Y" Then
                            My.Forms.mdiPortal.SplitContainer1.Panel2Collapsed = False
                        Else
                            My.Forms.mdiPortal.SplitContainer1.Panel2Collapsed = True
                        End If
                    Else
                        If F.Result = "Y" Then
                            F.ObjectSmartPortal.Visible = True
                        Else
                            F.ObjectSmartPortal.Visible = False
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any failure is replaced by a new Exception with no message or inner exception, so
            ' the original cause is lost to the caller.
            Throw New Exception
        End Try


    End Sub
    ''' <summary>
    ''' Same rule as the main list but with no special case, and exceptions reach the caller
    ''' unchanged.
    ''' </summary>
    Public Sub SetVisiblWindowClient()
        For Each F As clsFeatures In ListOfFeatureWindow
            If F.ObjectSmartPortal IsNot Nothing Then

                If F.Result = "Y" Then
                    F.ObjectSmartPortal.Visible = True
                Else
                    F.ObjectSmartPortal.Visible = False
                End If

            End If
        Next


    End Sub
    ''' <summary>
    ''' No return type is declared, so a boxed Boolean comes back as Object. Unlike
    ''' ContainResultClient, an unlisted feature or an error here gives False.
    ''' </summary>
    Public Function CheckResultMain(Feature As FeatureType)
        Try
            For Each F As clsFeatures In ListOfFeatureMain
                If F.FeaturesType = Feature Then
                    If F.Result = "Y" Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Next
        Catch

        End Try
        Return False
    End Function
End Class
