' For built-in most-active templates, this part of the Ranking form refreshes data through the
' ranking control's web-service call, disables the matching portal toolbar buttons and creates the
' timers. RefreshData, DisableButtonProcess and InitialTimerForDisableButton each log any
' exception and return without rethrowing it.
Partial Public Class Ranking
    Inherits frmMainModule

#Region "  EVENTS 'refresh tab"

    Public Overrides Sub RefreshData()
        Try
            If wcRanking1 IsNot Nothing Then
                ' The flag is set before GetWebservice runs, so it is already True during the
                ' call; if the call throws, the flag stays True.
                bActionRefresh = True
                wcRanking1.GetWebservice()
            End If
        Catch ex As Exception
            ' The log entry joins the declaring type, method signature, exception message and line
            ' number.
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub
#End Region

#Region "  TIMER"


    Private Sub DisableButtonProcess()
        Try
            ' A template that is not built-in, or any other parent template, matches neither
            ' branch and leaves every button unchanged.
            If Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso Controller.Builtin = True Then
                mdiPortal.ToolStripButtonSingleStk.Enabled = False
                mdiPortal.ToolStripButtonOption.Enabled = False
                mdiPortal.ToolStripButtonFuture.Enabled = False
            ElseIf Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Controller.Builtin = True Then
                mdiPortal.MostActiveButton1.Enabled = False
                mdiPortal.MostActiveButton2.Enabled = False
                mdiPortal.MostActiveButton3.Enabled = False
                mdiPortal.MostActiveButton4.Enabled = False
                mdiPortal.MostActiveButtonDR.Enabled = False
                ' Unlike the other buttons, the ETF button is reached through frmMainAppRef rather
                ' than mdiPortal.
                frmMainAppRef.MostActiveButtonETF.Enabled = False
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

    Private Sub InitialTimerForDisableButton()
        Try
            If (Controller.ParentTemplate = My.Resources.resStandardTemplate.TFEXMOSTACTIVE_TEMPLATE AndAlso Controller.Builtin = True) OrElse (Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Controller.Builtin = True) Then
                ' The Nothing checks create each timer only once and reuse it on later calls.
                ' Neither timer is started or given a handler here, and a new System.Timers.Timer
                ' starts disabled.
                If TmTimer Is Nothing Then
                    TmTimer = New System.Timers.Timer()
                    TmTimer.Interval = 500
                End If
                ' Only the MOSTACTIVE template also gets the 1000 ms timer; TFEXMOSTACTIVE gets
                ' just the 500 ms one.
                If Controller.ParentTemplate = My.Resources.resStandardTemplate.MOSTACTIVE_TEMPLATE AndAlso Controller.Builtin = True Then
                    If tmReCheckButtonType Is Nothing Then
                        tmReCheckButtonType = New System.Timers.Timer()
                        tmReCheckButtonType.Interval = 1000
                    End If
                End If
            End If
        Catch ex As Exception
            AddErrorToLog(System.Reflection.MethodInfo.GetCurrentMethod().DeclaringType.ToString() & ", " & System.Reflection.MethodInfo.GetCurrentMethod().ToString & " : " & ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region
End Class
