' Pushes live price updates for the active chart's symbol into the open order form. It runs only
' when that form exists, the active symbol type is SymbolSET and the symbol matches. It uses the
' message's change figures unless there is no previous price but there is an IPO price; in that
' case it works them out from the IPO price.
Imports System.Drawing.Imaging
Imports System.Web.HttpUtility
Imports TorneRel.Libraries.StockGridView.StockGridView
Imports TorneRel.Libraries.BroadcastMsg
Imports TorneRel.Libraries.Serialization.VisualDic
Imports TorneRel.Libraries.WebServiceAPI
Imports TorneRel.Windows.Forms.StockChart.GridControl
Imports TorneRel.Libraries.TechnicalAnalysis
Imports TorneRel.Libraries.Serialization
Imports AxSTOCKCHARTXLib
Imports System.Runtime.Remoting.Contexts
Imports System.Web.UI
Imports TorneRel.Libraries.TechnicalAnalysis.StockChart.TA_MovingAverage

Partial Public Class StockChart
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' While this is Nothing, the update routine below ignores every price message.
    ''' </summary>
    Public WithEvents frmOrder As FormOredrList


    Private Sub DataInUpdateFormTradeLineOrderProcess(ByVal nMessage As Message, ByVal strText As String, ByVal strSymbol As String)
        Dim strSymbolSearch = ""
        Dim nLP As Double = 0
        Dim nChg As Double = 0
        Dim nPChg As Double = 0
        Try
            If Me.frmOrder Is Nothing Then Exit Sub
            If ActiveChart.ActiveSymbolType <> Chart.SymbolTypes.SymbolSET Then Exit Sub
            If ActiveChart.ActiveSymbol <> strSymbol Then Exit Sub

            strSymbolSearch = nMessage.GetValue(Message.SET_LE.SYMBOL)
            nLP = nMessage.GetValue(Message.SET_LE.LP)
            nChg = nMessage.GetValue(Message.SET_LE.SET_CHG)
            nPChg = nMessage.GetValue(Message.SET_LE.SET_PCHG)

            ' With no previous close, change is measured against the IPO price; e.g. IPO 10 and
            ' last 12 give change 2 and percent 20. The IPOPrice <> 0 test keeps the division
            ' below from dividing by zero.
            If Me.PrevPrice = 0 AndAlso Me.IPOPrice <> 0 Then
                ' This tests the incoming last price, so both values are zero when the message
                ' carries no price.
                If nLP <> 0 Then
                    nChg = nLP - Me.IPOPrice
                    If nChg <> 0 Then
                        nPChg = (nChg * 100) / Me.IPOPrice
                    Else
                        nPChg = 0
                    End If
                Else
                    nChg = 0
                    nPChg = 0
                End If
            End If
            ' This compares the symbol read from the message body, not the strSymbol argument, so
            ' both must match before the stored fields and the form change.
            If Me.frmOrder IsNot Nothing AndAlso Me.frmOrder.strSymbol = strSymbolSearch Then
                Me.LastPrice = nLP
                Me.Chg = nChg
                Me.PChg = nPChg
                Me.frmOrder.UpDatePrice(nLP, nChg, nPChg)
            End If
        Catch Exp As Exception

            ' A failure while reading or converting a message value lands here, so nothing is
            ' updated and the error is only logged.
            mdlGlobal.AddErrorToLog(Reflection.MethodBase.GetCurrentMethod.DeclaringType.ToString & ", " & Reflection.MethodBase.GetCurrentMethod.ToString & " : " & Exp.Message & ", " & mdlGlobal.GetErrorLineNumber(Exp), Nothing)
        End Try
    End Sub

End Class
