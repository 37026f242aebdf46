' Briefly highlights one grid cell for a symbol by swapping its background colour on timer ticks,
' and holds the page data that decides whether the highlight still applies. A clsFlashActive
' instance captures the control, symbol, cell position and drawing surface when it is built. Its
' FlashActive method handles the elapsed events of a System.Timers.Timer passed in as sender. Each
' tick checks the control's active page, held by clsPagesCollection as one of its clsListOfSymbols
' pages.
Imports TorneRel.Windows.Forms.grdSymbol
Imports TorneRel.Windows.Forms.clsConnectionInfo
Public Class clsFlashActive


    Private Row As Integer
    Private Col As Integer
    Private wcImpactStock As wcImpactStock
    Private oStock As clsSymbol
    Private gDC As Graphics
    Public Sub New(ByRef wcStock As wcImpactStock, ByRef Item As clsSymbol, ByVal Row_ As Integer, ByVal Col_ As Integer, ByVal gDC_ As Graphics)
        wcImpactStock = wcStock
        Row = Row_
        Col = Col_
        oStock = Item
        gDC = gDC_
    End Sub

    ''' <summary>
    ''' A tick that finds the cell at BgColor paints FlashColor. The next tick restores BgColor and
    ''' stops the timer, so one flash spans two ticks.
    ''' </summary>
    Public Sub FlashActive(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Try
            If wcImpactStock.oPages.ActivePage.Symbols.Contains(oStock) = True Then
                If wcImpactStock.oGridList.BackColorMatrix(Row, Col) = wcImpactStock.BgColor Then


                    wcImpactStock.oGridList.BackColorMatrix(Row, Col) = wcImpactStock.FlashColor
                    wcImpactStock.oGridList.DrawCell(Row, Col, gDC)
                Else
                    wcImpactStock.oGridList.BackColorMatrix(Row, Col) = wcImpactStock.BgColor

                    wcImpactStock.oGridList.DrawCell(Row, Col, gDC)

                    sender.stop()

                End If
            Else
                ' When the symbol is no longer on the active page, the cell is reset and the timer
                ' stopped at once, so no flash colour is left behind.
                wcImpactStock.oGridList.BackColorMatrix(Row, Col) = wcImpactStock.BgColor
                wcImpactStock.oGridList.DrawCell(Row, Col, gDC)

                sender.stop()
            End If
        Catch ex As Exception
            ' The timer is stopped before the rethrow so a failing draw is not repeated on every
            ' later tick.
            If TypeOf sender Is System.Timers.Timer Then DirectCast(sender, System.Timers.Timer).Stop()
            Throw New Exception(ex.Message, ex)
        End Try

    End Sub


End Class
''' <summary>
''' One page of symbols; its Symbols list is what FlashActive checks for membership.
''' </summary>
Public Class clsListOfSymbols
    Private m_Symbols As New List(Of clsSymbol)
    Public dictSymbols As New Dictionary(Of String, clsSymbol)

    Public Property Symbols() As List(Of clsSymbol)
        Get
            Return m_Symbols
        End Get
        Set(ByVal value As List(Of clsSymbol))
            m_Symbols = value
        End Set
    End Property


End Class
Public Class clsPagesCollection

    Private m_ListOfSymbols As New List(Of clsListOfSymbols)
    Private m_ActivePage As clsListOfSymbols
    Private m_ActiveSymbol As clsSymbol
    Public Property ActiveSymbol() As clsSymbol
        Get
            Return m_ActiveSymbol
        End Get
        Set(ByVal value As clsSymbol)
            m_ActiveSymbol = value
        End Set
    End Property
    Public Property ActivePage() As clsListOfSymbols
        Get
            Return m_ActivePage
        End Get
        Set(ByVal value As clsListOfSymbols)
            m_ActivePage = value
        End Set
    End Property

    Public Property ListOfSymbols() As List(Of clsListOfSymbols)
        Get
            Return m_ListOfSymbols
        End Get
        Set(ByVal value As List(Of clsListOfSymbols))
            m_ListOfSymbols = value
        End Set
    End Property

End Class
