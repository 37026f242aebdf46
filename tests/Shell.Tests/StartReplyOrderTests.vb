Imports System.Threading
Imports System.Web.Services.Protocols
Imports SmartPortal
Imports Xunit

''' <summary>
''' The start's order: Market > Analysis follows the features of #109 and the title and
''' package of Cmd 0025, whichever reply the server gives first.
''' </summary>
<Collection("SmartWS")>
Public Class StartReplyOrderTests

    Private Const User As String = "reply-order"
    Private ReadOnly oStart As ProgramStartTests

    Public Sub New(ByVal oServer As ServerFixture)
        oStart = New ProgramStartTests(oServer)
    End Sub

    ''' <summary>
    ''' The test thread's message loop, but the reply of #109 (it begins with the feature bought) is
    ''' handed on only after the reply of 0025 (it begins with the user), or after 3 s.
    ''' </summary>
    Private Class TitleReplyFirst
        Inherits SynchronizationContext

        Private ReadOnly oLoop As New WindowsFormsSynchronizationContext()
        Private ReadOnly oTitleIn As New ManualResetEvent(False)

        Public Overrides Sub Post(ByVal d As SendOrPostCallback, ByVal state As Object)
            Hold(state)
            oLoop.Post(d, state)
        End Sub

        Public Overrides Sub Send(ByVal d As SendOrPostCallback, ByVal state As Object)
            Hold(state)
            oLoop.Send(d, state)
        End Sub

        Public Overrides Function CreateCopy() As SynchronizationContext
            Return Me
        End Function

        Private Sub Hold(ByVal state As Object)
            Dim oReply As InvokeCompletedEventArgs = TryCast(state, InvokeCompletedEventArgs)
            If oReply Is Nothing OrElse oReply.Error IsNot Nothing Then Exit Sub
            Dim strReply As String = CStr(oReply.Results(0))
            If strReply.StartsWith("ProbabilityAnalysis;") Then oTitleIn.WaitOne(3000)
            If strReply.StartsWith(User & "|") Then oTitleIn.Set()
        End Sub
    End Class

    ''' <summary>0025's reply coming before #109's: Market > Analysis > Probability Analysis is still shown and enabled.</summary>
    <Fact>
    Public Sub MarketAnalysisIsShownWhenTheTitleReplyComesFirst()
        Dim oBought As New SmartWS.Entitlements
        oBought.Features.Add("ProbabilityAnalysis")
        SmartWS.Entitlements.SetFor(User, oBought)
        ' (Else each new window of the start would put a context of its own in its place.)
        WindowsFormsSynchronizationContext.AutoInstall = False
        Dim frm As mdiPortal = oStart.StartAtConfigPage(User, oStart.ConfigPage(), New TitleReplyFirst)
        Try
            ' Both replies in: the features, and the title with the user's name.
            Assert.True(PumpUntil(Function() dictPermission.ContainsKey(FeatureType.ProbabilityAnalysis) AndAlso frm.Text.EndsWith(" - " & User), 30000), frm.Text)
            Assert.True(frm.AnalysisToolStripMenuItem1.Available AndAlso frm.AnalysisToolStripMenuItem1.Enabled, "Market > Analysis is hidden or disabled")
            Assert.True(frm.ProbabilityAnalysisToolStripMenuItem.Enabled)
        Finally
            oStart.Close(frm)
            WindowsFormsSynchronizationContext.AutoInstall = True
            SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        End Try
    End Sub

End Class
