' Prepares the ranking grid's change column for the impact group and starts background refetches
' of ranking data. SetChgPChgImpactStyle writes either absolute or percent change into grid column
' 4 from oList.ListImpact, one grid row per list item. GetWebservice sets one oList flag to False,
' chosen by RankingGroup and m_RankingType, then starts bgWorker if it is idle. ChkVal turns blank
' or non-numeric strings into "0".
Imports clsGridList
Imports System.ComponentModel
Imports TorneRel.Libraries.EncryptCharacter
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.WebService
Imports System.Reflection


Partial Public Class wcRanking
    Inherits System.Windows.Forms.UserControl

#Region " class variable "
#End Region

    ''' <summary>
    ''' Does anything only when RankingGroup is GroupImpact. Row 1 holds the column header, and data
    ''' rows are filled in the order of ListImpact.
    ''' </summary>
    Private Sub SetChgPChgImpactStyle()
        Try
            ' Starts at 2 because row 1 is the header, so the first ListImpact item lands in grid
            ' row 2, the second in row 3, and so on.
            Dim i As Integer = 2
            Dim item As clsImpact

            If RankingGroup = enumRankingGroup.GroupImpact Then
                ' Set header of chg/%chg column.
                If ChgPChgImpactStyle = enumChgPChgStyle.Chg Then
                    oGridList.TextMatrix(1, 4) = "Chg"
                    If oList IsNot Nothing Then
                        If oList.ListImpact IsNot Nothing Then
                            ' Format num col & add underline
                            For Each item In oList.ListImpact
                                ' Chg mode underlines each value cell and PChg mode clears the
                                ' underline, so switching styles also resets the underline on
                                ' every row.
                                oGridList.TextUnderlineMatrix(i, 4) = True
                                ' Check chg value
                                If IsNumeric(item.Chg) AndAlso item.Prev > 0 Then
                                    ' Two decimals with digit grouping, so 1234.5 is shown as
                                    ' "1,234.50".
                                    oGridList.TextMatrix(i, 4) = FormatNumber(item.Chg, 2, TriState.True)
                                Else
                                    oGridList.TextMatrix(i, 4) = "N/A"
                                End If

                                i += 1
                            Next
                        End If
                    End If
                ElseIf ChgPChgImpactStyle = enumChgPChgStyle.PChg Then
                    ' Set header of chg/%chg column.
                    oGridList.TextMatrix(1, 4) = "%Chg"
                    If oList IsNot Nothing Then
                        If oList.ListImpact IsNot Nothing Then
                            ' Format num col
                            For Each item In oList.ListImpact
                                oGridList.TextUnderlineMatrix(i, 4) = False
                                ' Check Pchg value
                                If IsNumeric(item.Chg) AndAlso item.Prev > 0 Then
                                    ' Uses the same test as Chg mode, on Chg and Prev, but the
                                    ' value written is PChg.
                                    oGridList.TextMatrix(i, 4) = FormatNumber(item.PChg, 2, TriState.True)
                                Else
                                    oGridList.TextMatrix(i, 4) = "N/A"
                                End If

                                i += 1
                            Next
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ' The exception is logged and swallowed, so rows written before the failure keep their
            ' new values.
            AddErrorToLog(MethodBase.GetCurrentMethod.DeclaringType.ToString, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing when bgWorker is Nothing. Otherwise it clears only the one flag that matches
    ''' the current group and type.
    ''' </summary>
    Public Sub GetWebservice()
        If Not bgWorker Is Nothing Then
            Select Case RankingGroup
                Case enumRankingGroup.GroupMainboard, enumRankingGroup.GroupSwing ' Main Board
                    Select Case m_RankingType
                        Case enumRankingType.DerivativeVolume, enumRankingType.DerivativeValue, enumRankingType.DerivativeGainer, enumRankingType.DerivativeLoser
                            oList.bIsGetWsDerivative = False
                        Case enumRankingType.DRVolume, enumRankingType.DRValue, enumRankingType.DRGainer, enumRankingType.DRLoser
                            oList.bIsGetWsDR = False
                        Case enumRankingType.ETFVolume, enumRankingType.ETFValue, enumRankingType.ETFGainer, enumRankingType.ETFLoser
                            oList.bIsGetWsETF = False
                        Case enumRankingType.ForeignVolume, enumRankingType.ForeignValue, enumRankingType.ForeignGainer, enumRankingType.ForeignLoser
                            oList.bIsGetWsForeign = False
                        Case enumRankingType.MAIVolume, enumRankingType.MAIValue, enumRankingType.MAIGainer, enumRankingType.MAILoser
                            oList.bIsGetWsMai = False
                        ' In the mainboard and swing groups, any type not listed above clears the
                        ' mainboard flag.
                        Case Else
                            oList.bIsGetWsMainboard = False
                    End Select
                Case enumRankingGroup.GroupImpact ' Impact 50
                    oList.bIsGetWsImpact = False
                Case enumRankingGroup.GroupTfex ' Tfex
                    Select Case m_RankingType
                        Case enumRankingType.TfexGainer, enumRankingType.TfexLoser, enumRankingType.TfexVolume, enumRankingType.TfexValue, enumRankingType.TfexOpenInt
                            oList.bIsGetWsTfex = False
                        Case enumRankingType.TfexGainer_Option, enumRankingType.TfexLoser_Option, enumRankingType.TfexVolume_Option, enumRankingType.TfexValue_Option, _
                        enumRankingType.TfexOpenInt_Option
                            oList.bIsGetWsTfexOption = False
                        Case enumRankingType.TfexGainer_SingleStk, enumRankingType.TfexLoser_SingleStk, enumRankingType.TfexVolume_SingleStk, enumRankingType.TfexValue_SingleStk, _
                        enumRankingType.TfexOpenInt_SingleStk
                            oList.bIsGetWsSingleStk = False
                        Case enumRankingType.ProjectOpenGainer, enumRankingType.ProjectOpenLoser, enumRankingType.SwingMainboard, enumRankingType.SwingForeign, enumRankingType.SwingMAI
                    End Select
                ' Only the two project-open types clear bIsGetWsPo. Other types in this group
                ' leave every flag as it is.
                Case enumRankingGroup.GroupPO ' Project Open
                    Select Case m_RankingType
                        Case enumRankingType.ProjectOpenGainer, enumRankingType.ProjectOpenLoser
                            oList.bIsGetWsPo = False
                    End Select
            End Select

            ' If the worker is already running, no new run starts here, but the flag cleared above
            ' stays False.
            If Not bgWorker.IsBusy Then
                bgWorker.RunWorkerAsync()
            End If
        End If
    End Sub

#Region "Check value about get from web service"

    ''' <summary>
    ''' Blank or non-numeric input becomes "0", and numeric text is returned as it came in. For
    ''' example, "abc" gives "0" and "12.5" gives "12.5".
    ''' </summary>
    Private Function ChkVal(ByVal Value As String) As String
        If Value = "" OrElse Not IsNumeric(Value) Then
            Value = 0
        Else
            Value = Value
        End If
        Return Value
    End Function

#End Region
End Class
