' Configures the wcRanking1 ranking grid for the feature the controller names, and passes the main
' color, flash and volume-display settings on to it. LoadTemplate is the main path. It sets the
' historical permission and reads the exclude parameters behind per-feature permission checks. It
' copies the symbol lists into the grid, maps the FeatureType to a ranking type, and raises one
' realtime flag per board group through the SetFlagRealtime helpers. It then keeps current-index
' entries in dictMostActiveSetCurIdx or dictMostActiveTfexCurIdx for built-in features under the
' two most-active templates. Every member except the empty UpdateAutoComplete catches exceptions
' and logs them instead of rethrowing.
Imports TorneRel.Windows.Forms

Partial Public Class Ranking
    Inherits frmMainModule

#Region "Member"
#End Region

#Region "Feature Code"
    'Public parameter
    '"SETExcludeDW" "SETExcludeW" "ExcludeETF" "Exclude1R_ETF" "Exclude2R_ETF" "Exclude2L_ETF"
#End Region


#Region "Properties"
    ''' <summary>
    ''' AndAlso binds tighter than OrElse, so Controller.Builtin gates only the four main-board
    ''' features. The four ETF-board features return True whether or not Builtin is set. Any other
    ''' feature returns False.
    ''' </summary>
    Private Function IsPermissionOfExcludeETF(FeatureTypeId As FeatureType) As Boolean
        Dim res As Boolean = False
        Try
            If Me.Controller.Builtin AndAlso
                (FeatureTypeId = FeatureType.MostActiveMainBoardGainer OrElse
                FeatureTypeId = FeatureType.MostActiveMainBoardLoser OrElse
                FeatureTypeId = FeatureType.MostActiveMainBoardValue OrElse
                FeatureTypeId = FeatureType.MostActiveMainBoardVolume) OrElse
                (FeatureTypeId = FeatureType.MostActiveETFBoardGainer OrElse
                FeatureTypeId = FeatureType.MostActiveETFBoardLoser OrElse
                FeatureTypeId = FeatureType.MostActiveETFBoardValue OrElse
                FeatureTypeId = FeatureType.MostActiveETFBoardVolume) Then
                res = True
            End If

        Catch ex As Exception
            ' On an exception res keeps its False start value, so the caller treats the feature as
            ' having no ETF exclude permission. The log line joins the declaring type, the method
            ' signature, the message and the text from GetErrorLineNumber.
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try

        Return res
    End Function
#End Region

#Region "Override Methods"
    ''' <summary>
    ''' Every exclude flag is first forced to False and raised only from a parameter, so a later
    ''' call for another feature never keeps a flag from an earlier one. The symbol lists are
    ''' replaced rather than appended, and Type is set last among the grid settings, before the
    ''' index dictionaries are updated.
    ''' </summary>
    Public Overrides Sub LoadTemplate()
        Try
            SetGetHistoricalPermission(Controller.FeatureTypeId)
            CheckForResetButtonToStart()

            ' Only the presence of the feature key in dictPermission counts here; the stored value
            ' is not read.
            If dictPermission.ContainsKey(Controller.FeatureTypeId) Then
                wcRanking1.bPermissionAuthen = True
            Else
                wcRanking1.bPermissionAuthen = False
            End If
            'add cover warrant symbol to wcRanking
            wcRanking1.DerivativeWarrantSymbols = arrListCoverWarrantSymbol
            'initial exclude option
            ' Reset before the permission check so that a feature without the permission always
            ' ends with ExcludeDW False.
            wcRanking1.ExcludeDW = False
            If IsPermissionOfExcludeDW(Controller.FeatureTypeId) Then
                ' If GetParameter returns Nothing, VB string comparison treats Nothing as equal to
                ' "", so the <> "" test fails and Trim is never reached. For example, " True "
                ' trims and lowers to "true" and sets the flag, while "1" or "yes" leave it False.
                Dim strExcludeDW As String = Controller.GetParameter("SETExcludeDW", Nothing)
                If strExcludeDW <> "" Then
                    If strExcludeDW.Trim.ToLower = "true" Then
                        wcRanking1.ExcludeDW = True
                    End If
                End If
            End If

            wcRanking1.ExcludeW = False
            ' The warrant exclude follows the same pattern as the DW exclude: permission check
            ' first, then a case-insensitive, trimmed match on "true".
            If IsPermissionOfExcludeW(Controller.FeatureTypeId) Then
                Dim strExcludeW As String = Controller.GetParameter("SETExcludeW", Nothing)
                wcRanking1.ExcludeW = False
                If strExcludeW <> "" Then
                    If strExcludeW.Trim.ToLower = "true" Then
                        wcRanking1.ExcludeW = True
                    End If
                End If
            End If

            ' All four ETF exclude flags are cleared before the permission check, so a feature
            ' without ETF permission ends with every one of them False.
            wcRanking1.ExcludeETF = False
            wcRanking1.Exclude1R_ETF = False
            wcRanking1.Exclude2L_ETF = False
            wcRanking1.Exclude2R_ETF = False

            If IsPermissionOfExcludeETF(Controller.FeatureTypeId) Then
                ' The four parameters are read and tested independently, so any combination of the
                ' ETF exclusions can be on at once. A missing or non-"true" value leaves its own
                ' flag False without affecting the others.
                Dim strExcludeETF As String = Controller.GetParameter("ExcludeETF", Nothing)
                Dim strExclude1R_ETF As String = Controller.GetParameter("Exclude1R_ETF", Nothing)
                Dim strExclude2R_ETF As String = Controller.GetParameter("Exclude2R_ETF", Nothing)
                Dim strExclude2L_ETF As String = Controller.GetParameter("Exclude2L_ETF", Nothing)
                If strExcludeETF <> "" Then
                    If strExcludeETF.Trim.ToLower = "true" Then
                        wcRanking1.ExcludeETF = True
                    End If
                End If
                If strExclude1R_ETF <> "" Then
                    If strExclude1R_ETF.Trim.ToLower = "true" Then
                        wcRanking1.Exclude1R_ETF = True
                    End If
                End If
                If strExclude2R_ETF <> "" Then
                    If strExclude2R_ETF.Trim.ToLower = "true" Then
                        wcRanking1.Exclude2R_ETF = True
                    End If
                End If
                If strExclude2L_ETF <> "" Then
                    If strExclude2L_ETF.Trim.ToLower = "true" Then
                        wcRanking1.Exclude2L_ETF = True
                    End If
                End If
            End If
            ' Each grid list is cleared before AddRange, so repeated LoadTemplate calls replace
            ' the contents instead of piling up duplicate symbols. The DR list is passed as an
            ' array copy made by ToArray.
            wcRanking1.arrListOfSymbolDR.Clear()
            wcRanking1.arrListOfSymbolDR.AddRange(arrListOfSymbolDR.ToArray)
            'Add arrListOfSymbolW to wcRanking
            wcRanking1.arrListOfSymbolW.Clear()
            wcRanking1.arrListOfSymbolW.AddRange(arrListOfSymbolW)

            wcRanking1.arrListOfSymbolETF.Clear()
            wcRanking1.arrListOfSymbolETF.AddRange(arrListOfSymbolETF)

            wcRanking1.arrListOfSymbol1R_ETF.Clear()
            wcRanking1.arrListOfSymbol1R_ETF.AddRange(arrListOfSymbol1R_InverseETFs)

            wcRanking1.arrListOfSymbol2L_ETF.Clear()
            wcRanking1.arrListOfSymbol2L_ETF.AddRange(arrListOfSymbol2L_LeveragedETFs)

            wcRanking1.arrListOfSymbol2R_ETF.Clear()
            wcRanking1.arrListOfSymbol2R_ETF.AddRange(arrListOfSymbol2R_LeveragedInverseETFs)

            ' Each recognised feature sets one ranking type. A feature not listed here leaves
            ' wcRanking1.Type as it already was and raises no realtime flag.
            Select Case Controller.FeatureTypeId
                ' Derivative warrant, DR, ETF, MAI, foreign and TFEX option features also call
                ' their SetFlagRealtime helper right after Type is set.
                Case FeatureType.MostActiveDerivativeBoardGainer
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_WARRANT_GAINER
                    SetFlagRealtimeDerivativeWarrant()
                Case FeatureType.MostActiveDerivativeBoardLoser
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_WARRANT_LOSER
                    SetFlagRealtimeDerivativeWarrant()
                Case FeatureType.MostActiveDerivativeBoardValue
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_WARRANT_VALUE
                    SetFlagRealtimeDerivativeWarrant()
                Case FeatureType.MostActiveDerivativeBoardVolume
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_WARRANT_VOL
                    SetFlagRealtimeDerivativeWarrant()
                Case FeatureType.MostActiveDRBoardGainer
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_DR_GAINER
                    SetFlagRealtimeDR()
                Case FeatureType.MostActiveDRBoardLoser
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_DR_LOSER
                    SetFlagRealtimeDR()
                Case FeatureType.MostActiveDRBoardValue
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_DR_VALUE
                    SetFlagRealtimeDR()
                Case FeatureType.MostActiveDRBoardVolume
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_DR_VOL
                    SetFlagRealtimeDR()
                Case FeatureType.MostActiveETFBoardGainer
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_ETF_GAINER
                    SetFlagRealtimeETF()
                Case FeatureType.MostActiveETFBoardLoser
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_ETF_LOSER
                    SetFlagRealtimeETF()
                Case FeatureType.MostActiveETFBoardValue
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_ETF_VALUE
                    SetFlagRealtimeETF()
                Case FeatureType.MostActiveETFBoardVolume
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.RK_ETF_VOL
                    SetFlagRealtimeETF()
                ' The main-board features set only Type and call no SetFlagRealtime helper.
                Case FeatureType.MostActiveMainBoardValue
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET_VALUE
                Case FeatureType.MostActiveMainBoardVolume
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET_VOLUME
                Case FeatureType.MostActiveMainBoardGainer
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET_GAINER
                Case FeatureType.MostActiveMainBoardLoser
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET_LOSER
                Case FeatureType.MostActiveMAIValue
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET50_VALUE
                    SetFlagRealtimeMAI()
                Case FeatureType.MostActiveMAIVolume
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET50_VOLUME
                    SetFlagRealtimeMAI()
                Case FeatureType.MostActiveMAIGainer
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET50_GAINER
                    SetFlagRealtimeMAI()
                Case FeatureType.MostActiveMAILoser
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET50_LOSER
                    SetFlagRealtimeMAI()
                Case FeatureType.MostActiveForeignValue
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.FOREIGN_VALUE
                    SetFlagRealtimeForeign()
                Case FeatureType.MostActiveForeignVolume
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.FOREIGN_VOLUME
                    SetFlagRealtimeForeign()
                Case FeatureType.MostActiveForeignGainer
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.FOREIGN_GAIN
                    SetFlagRealtimeForeign()
                Case FeatureType.MostActiveForeignLoser
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.FOREIGN_LOSS
                    SetFlagRealtimeForeign()
                ' TFEX futures set only Type, while the TFEX option cases below also call
                ' SetFlagRealtimeTFEXOption.
                Case FeatureType.MostActiveValueTFEX
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEX_VALUE
                Case FeatureType.MostActiveVolumeTFEX
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEX_VOLUME
                Case FeatureType.MostActiveOpenIntTFEX
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEX_OPENINT
                Case FeatureType.MostActiveGainerTFEX
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEX_GAINER
                Case FeatureType.MostActiveLoserTFEX
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEX_LOSER
                Case FeatureType.MostActiveValueTFEXOption
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEXOPT_VALUE
                    SetFlagRealtimeTFEXOption()
                Case FeatureType.MostActiveVolumeTFEXOption
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEXOPT_VOLUME
                    SetFlagRealtimeTFEXOption()
                Case FeatureType.MostActiveOpenIntTFEXOption
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEXOPT_OPENINT
                    SetFlagRealtimeTFEXOption()
                Case FeatureType.MostActiveGainerTFEXOption
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEXOPT_GAINER
                    SetFlagRealtimeTFEXOption()
                Case FeatureType.MostActiveLoserTFEXOption
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEXOPT_LOSER
                    SetFlagRealtimeTFEXOption()
                ' Impact, projected-open, swing and TFEX single-stock features set only Type, with
                ' no realtime flag.
                Case FeatureType.ImpactGainer
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET_POSITIVEIMPACT
                Case FeatureType.ImpactLoser
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET_NEGATIVEIMPACT
                Case FeatureType.ProjectOpenGainer
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.PROJECT_OPEN_GAIN
                Case FeatureType.ProjectOpenLoser
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.PROJECT_OPEN_LOSS
                Case FeatureType.MostSwingMainboard
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET_SWING
                Case FeatureType.MostSwingForeign
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.FOREIGN_SWING
                Case FeatureType.MostSwingMAI
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.SET50_SWING
                Case FeatureType.MostActiveGainerTfexSingleStk
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEX_SINGLE_GAINER
                Case FeatureType.MostActiveLoserTfexSingleStk
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEX_SINGLE_LOSER
                Case FeatureType.MostActiveVolumeTfexSingleStk
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEX_SINGLE_VOL
                Case FeatureType.MostActiveOpenIntTfexSingleStk
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEX_SINGLE_OPENINT
                Case FeatureType.MostActiveValueTfexSingleStk
                    wcRanking1.Type = prjRanking.wcRanking.enumRankingType.TFEX_SINGLE_VALUE
            End Select

            ' The disable-button timer is set up after Type has been chosen and before the index
            ' dictionaries are touched.
            Call InitialTimerForDisableButton()
            ' A key is added with index 0 only when absent, so an index already stored for this
            ' feature survives a reload here. Features that are not built in, or that sit under
            ' any other parent template, add nothing to either dictionary.
            If Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                If (dictMostActiveSetCurIdx.ContainsKey(Controller.FeatureTypeId) = False) Then
                    dictMostActiveSetCurIdx.Add(Controller.FeatureTypeId, 0)
                End If
            ElseIf Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                If (dictMostActiveTfexCurIdx.ContainsKey(Controller.FeatureTypeId) = False) Then
                    dictMostActiveTfexCurIdx.Add(Controller.FeatureTypeId, 0)
                End If

            End If

            ' The flag is True only when the feature is built in and its parent is one of the two
            ' most-active templates. For example, a built-in feature under another template ends
            ' with False.
            wcRanking1.bIsStanddardTemplate = False
            If Controller.Builtin = True Then
                If Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE OrElse Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE Then
                    wcRanking1.bIsStanddardTemplate = True
                End If
            End If

            'get the most active stock index
            If Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                If wcRanking1.AllowGetHistorical Then
                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveMainBoardGainer) = 0
                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveMainBoardLoser) = 0
                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveMainBoardValue) = 0
                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveMainBoardVolume) = 0

                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveForeignGainer) = 0
                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveForeignLoser) = 0
                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveForeignValue) = 0
                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveForeignVolume) = 0

                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveMAIGainer) = 0
                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveMAILoser) = 0
                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveMAIValue) = 0
                    dictMostActiveSetCurIdx.Item(FeatureType.MostActiveMAIVolume) = 0
                End If
            ElseIf Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso Controller.Builtin Then
                ' The fifteen Future, Option and Single Stock keys of this template are reset
                ' here, in the TFEX dictionary.
                If wcRanking1.AllowGetHistorical Then
                    ' On this path only the TFEX dictionary is reset; dictMostActiveSetCurIdx is
                    ' left as it is.
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveGainerTFEX) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveLoserTFEX) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveValueTFEX) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveVolumeTFEX) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveOpenIntTFEX) = 0

                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveGainerTFEXOption) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveLoserTFEXOption) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveValueTFEXOption) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveVolumeTFEXOption) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveOpenIntTFEXOption) = 0

                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveGainerTfexSingleStk) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveLoserTfexSingleStk) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveValueTfexSingleStk) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveVolumeTfexSingleStk) = 0
                    dictMostActiveTfexCurIdx.Item(FeatureType.MostActiveOpenIntTfexSingleStk) = 0
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' These helpers test BuildIn, not Controller.Builtin, together with IsStandardTemplate on the
    ''' parent template. They only ever set their flag to True and never clear it.
    ''' </summary>
    Private Sub SetFlagRealtimeDerivativeWarrant()
        Try
            If BuildIn AndAlso IsStandardTemplate(Controller.ParentTemplate) Then Exit Sub
            wcRanking1.FlagStartDerivative = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same guard as the other SetFlagRealtime helpers; it is called for the four DR features.
    ''' </summary>
    Private Sub SetFlagRealtimeDR()
        Try
            If BuildIn AndAlso IsStandardTemplate(Controller.ParentTemplate) Then Exit Sub
            wcRanking1.FlagStartDR = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub SetFlagRealtimeETF()
        Try
            ' Like the other SetFlagRealtime methods, this exits only when both conditions hold.
            ' FlagStartETF is set unless the feature is both built in and under a standard
            ' template.
            If BuildIn AndAlso IsStandardTemplate(Controller.ParentTemplate) Then Exit Sub
            wcRanking1.FlagStartETF = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Same guard; it is called for the five TFEX option features.
    ''' </summary>
    Private Sub SetFlagRealtimeTFEXOption()
        Try
            If BuildIn AndAlso IsStandardTemplate(Controller.ParentTemplate) Then Exit Sub
            wcRanking1.FlagStartTFEXOption = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' Same guard; it is called for the four MAI features, which map to the SET50 ranking types.
    ''' </summary>
    Private Sub SetFlagRealtimeMAI()
        Try
            If BuildIn AndAlso IsStandardTemplate(Controller.ParentTemplate) Then Exit Sub
            wcRanking1.FlagStartMAI = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub
    ''' <summary>
    ''' Same guard; it is called for the four foreign features.
    ''' </summary>
    Private Sub SetFlagRealtimeForeign()
        Try
            If BuildIn AndAlso IsStandardTemplate(Controller.ParentTemplate) Then Exit Sub
            wcRanking1.FlagStartForeign = True
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

#Region "Methods Click"
    ''' <summary>
    ''' The worker receives the opposite of the current FilterAvgValue5 state, so each click toggles
    ''' the filter. For example, if FilterAvgValue5 is True, RunWorkerAsync gets False.
    ''' </summary>
    Public Sub btnFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            ' A missing or busy worker makes the click do nothing, so a second click cannot start
            ' RunWorkerAsync while a run is in progress. The tool button is disabled only after
            ' both checks pass.
            If bgWorker Is Nothing Then Exit Sub
            If bgWorker.IsBusy Then Exit Sub
            If ToolButton IsNot Nothing Then ToolButton.Enable = False
            Dim bAddFilter As Boolean = wcRanking1.FilterAvgValue5
            If bAddFilter Then
                bAddFilter = False
            Else
                bAddFilter = True
            End If
            bgWorker.RunWorkerAsync(bAddFilter)

        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub


    ''' <summary>
    ''' If the grid does not exist the call returns quietly; otherwise the new-session clearing of
    ''' DR data is left to wcRanking1.
    ''' </summary>
    Public Sub CheckClearDRNewSession()
        Try
            If wcRanking1 Is Nothing Then Exit Sub
            wcRanking1.ClearDRNewSession()
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))

        End Try
    End Sub

#End Region


#Region "Implement Interface"

    ''' <summary>
    ''' The fifteen grid colors are copied one to one from MainColor, and nothing is done when the
    ''' grid is Nothing.
    ''' </summary>
    Public Overrides Sub UpdateColor()
        Try
            If wcRanking1 Is Nothing = False Then
                With wcRanking1
                    .UpColor = MainColor.Up
                    .NoChgColor = MainColor.NoChg
                    .DownColor = MainColor.Down
                    .DateTimeColor = MainColor.DateTime
                    .VolumeColor = MainColor.Volume
                    .ValueColor = MainColor.Value
                    .CeilingColor = MainColor.Ceiling
                    .FloorColor = MainColor.Floor
                    .PrevColor = MainColor.Prev
                    .NormalColor = MainColor.Normal
                    .BgColor = MainColor.Bg
                    .GridColor = MainColor.Grid
                    .HeaderBgColor = MainColor.HeaderBg
                    .SortHeaderBgColor = MainColor.SortHeaderBg
                    .FontHeaderColor = MainColor.FontHeader
                End With
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' The global flash option goes through ConvertFlagOption before it reaches the grid.
    ''' </summary>
    Public Overrides Sub UpdateFlash()
        Try
            If wcRanking1 Is Nothing = False Then
                wcRanking1.Flash = ConvertFlagOption(MainGeneral.Flash)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

    ''' <summary>
    ''' This override is intentionally empty and has no error handling, because the ranking grid
    ''' takes no autocomplete setting.
    ''' </summary>
    Public Overrides Sub UpdateAutoComplete()
        'Do nothing
    End Sub

    ''' <summary>
    ''' Like UpdateFlash, the global display-volume option goes through ConvertFlagOption before it
    ''' reaches the grid.
    ''' </summary>
    Public Overrides Sub UpdateDisplayVolume()
        Try
            If wcRanking1 Is Nothing = False Then
                wcRanking1.DisplayVolume = ConvertFlagOption(MainGeneral.DisplayVolume)
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.ToString + ", " + System.Reflection.MethodBase.GetCurrentMethod().ToString + " : " + ex.Message + ", " + GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Class
