' Form class built on the portal's main module base that holds a stock chart control, a start and
' end date, four toolbar items and a queue of trade line orders. NewControl builds the chart
' through CreateStockChartControl and catches any exception, logging it so that a failed build
' does not propagate to the caller.
Imports nsoftware.IPWorksSSL
Imports TorneRel.Libraries.Serialization.Serializer
Imports TorneRel.Libraries.Serialization.Enums
Imports System.Reflection
Imports System.Collections.Generic
Imports TorneRel.Libraries.WebService.SmartPortalServiceBase
Imports TorneRel.Windows.Forms.StockChart
Imports TorneRel.Windows.Forms.StockChart.BaseLib.Utility.TextMessage
Imports TorneRel.Windows.Forms.StockChart.Class_AQ
Imports TorneRel.Windows.Forms.StockChart.BaseLib.BaseChart.WsReader
Imports TorneRel.Windows.Forms.AlertSettings
Imports TorneRel.Windows.Forms.AlertSettings.frmAlertDefault
Imports TorneRel.Windows.Forms.StockChart.idatasourceconfigdefault.Loading
Imports TorneRel.Windows.Forms.AlertPopup.clsAlert
Imports TorneRel.Libraries.Serialization
Imports TorneRel.Libraries.BroadcastMsg
Imports System.Drawing.Drawing2D
Imports System.Reflection.Emit
Imports PopupNotifier
Imports TorneRel.Windows.Forms.TradeLineOrder
Imports TorneRel.Windows.Forms.ThreeBestBidOffer
Imports TorneRel.Windows.Forms.ThreeBestBidOffer10


Partial Public Class StockChart

#Region "MEMBER"

    Inherits SmartPortal.frmMainModule

#Region "INIT"
    Friend WithEvents wcStockChart1 As TorneRel.Windows.Forms.StockChart.StockChart
    Public LastToolLine As TorneRel.Windows.Forms.StockChart.LineStudy
    Dim ChartMode As ChartModes

    ''' <summary>
    ''' Both flags are Boolean fields and so start as False until code sets them.
    ''' </summary>
    Dim InitialCompleted, userLoadingTemplate As Boolean
    Dim components As System.ComponentModel.IContainer
    Friend WithEvents BackgroundMovePoint As System.ComponentModel.BackgroundWorker
    Dim userChanged As Boolean
    Public _StartDate As Date
    Public _EndDate As Date
#End Region
#Region "Broadcast Message"

    Dim itemLink1 As ToolStripItem
    Dim itemLink2 As ToolStripItem
    Dim itemLink3 As ToolStripItem
    Dim itemLink4 As ToolStripItem

    Dim UseChartSetting As Boolean
    ''' <summary>
    ''' Trade line order items leave this queue in the same order they were added.
    ''' </summary>
    Private oListOfTradeLineOrder As Queue(Of TorneRel.Windows.Forms.TradeLineOrder.TradeLineOrderItem)
    Private b_loaded As Boolean
    Private tmMoveTradeLineOrder As TaggedTimer

#End Region

#End Region

#Region "SUB"
    ''' <summary>
    ''' The empty override means a font update requested through the base class makes no change to
    ''' this form.
    ''' </summary>
    Public Overrides Sub UpdateFont()

    End Sub
    Public Overrides Sub NewControl()
        Try
            Call CreateStockChartControl()
        Catch ex As Exception
            ' The log entry joins the declaring type, the method signature, the exception message
            ' and the line number from GetErrorLineNumber; the exception is not rethrown.
            AddErrorToLog(MethodBase.GetCurrentMethod().DeclaringType.ToString & ", " & MethodBase.GetCurrentMethod().ToString & " : " + ex.Message & ", " & GetErrorLineNumber(ex))
        End Try
    End Sub

#End Region

End Class
