''' <summary>
''' Groups three two-member enumerations, each naming one binary choice in place of a Boolean.
''' </summary>
Public Class enumBoolean
	Public Enum LivePriceOrHistory
		Live
		History
	End Enum
	Public Enum CompanyStock
		Company
		Stock
	End Enum
	Public Enum FundamentalType
		Profit
		Statistical
	End Enum
End Class
