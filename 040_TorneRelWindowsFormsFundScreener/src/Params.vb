''' <summary>
''' Collects all reference data: specials as a flat id-to-Param dictionary, and valuations,
''' fundamentals, performances and charge_fees as group-name-to-ParamGroup maps. Condition.display
''' scans these. The sorted dictionaries iterate in key order, which decides which group wins when
''' an id appears in several.
''' </summary>
Public Class Params
    Public specials As Dictionary(Of String, Param) = New Dictionary(Of String, Param)
    Public valuations As SortedDictionary(Of String, ParamGroup) = New SortedDictionary(Of String, ParamGroup)
    Public fundamentals As SortedDictionary(Of String, ParamGroup) = New SortedDictionary(Of String, ParamGroup)
    Public performances As SortedDictionary(Of String, ParamGroup) = New SortedDictionary(Of String, ParamGroup)
    Public charge_fees As SortedDictionary(Of String, ParamGroup) = New SortedDictionary(Of String, ParamGroup)
    Public brokers As SortedDictionary(Of String, Broker) = New SortedDictionary(Of String, Broker)
    Public fund_types As SortedDictionary(Of String, FundType) = New SortedDictionary(Of String, FundType)

    Public tax_types As SortedDictionary(Of String, clsFundTaxAllowanceItem) = New SortedDictionary(Of String, clsFundTaxAllowanceItem)
    Public criterias As Dictionary(Of String, Criteria) = New Dictionary(Of String, Criteria)
End Class
