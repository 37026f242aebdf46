Namespace Global.TorneRel.Windows.Forms.StockChart
    ''' <summary>
    ''' The fund list entry under the name that the program and the chart use (clsSymbolFundItem
    ''' under its other name). The portal fills it from the fund list, and the company and category
    ''' items of this part keep it by symbol. The s* names are the portal's for the same fields.
    ''' </summary>
    Public Class SymbolFundItem
        Inherits TorneRel.Windows.Forms.FundRanking.clsSymbolFundItem

        Public Property sNameEn As String
            Get
                Return FullName
            End Get
            Set(value As String)
                FullName = value
            End Set
        End Property

        ''' <summary>Management company id.</summary>
        Public Property sPCID As String
            Get
                Return UniqueId
            End Get
            Set(value As String)
                UniqueId = value
            End Set
        End Property

        ''' <summary>Fund project id.</summary>
        Public Property sID As String
            Get
                Return ProjId
            End Get
            Set(value As String)
                ProjId = value
            End Set
        End Property

        ''' <summary>AIMC category id.</summary>
        Public Property sAIMCID As String
            Get
                Return CatId
            End Get
            Set(value As String)
                CatId = value
            End Set
        End Property

        Public Property sTaxType As String = ""

        ''' <summary>Where the fund's fact sheet is downloaded from (the portal's fund menu).</summary>
        Public Property FactSheetUrl As String = ""
    End Class
End Namespace
