''' <summary>
''' Groups one ConfigDataItem per configuration section in twenty public fields, among them the news
''' feed, trade line orders, alerts, chart tools, colour, font and templates. Every field starts as
''' Nothing, so code reading a section must check for Nothing before touching its name, value or
''' data type.
''' </summary>
Public Class ConfigData
    Public news_rss_feed As ConfigDataItem = Nothing
    Public trade_line_orders As ConfigDataItem = Nothing
    Public trade_line_orders_log As ConfigDataItem = Nothing
    Public alert As ConfigDataItem = Nothing
    Public alert_popup As ConfigDataItem = Nothing
    Public bcs As ConfigDataItem = Nothing
    Public bcs_msg As ConfigDataItem = Nothing
    Public chart_setting As ConfigDataItem = Nothing
    Public chart_tool As ConfigDataItem = Nothing
    Public chart_tool_news As ConfigDataItem = Nothing
    Public chart_tool_news3 As ConfigDataItem = Nothing
    Public chart_tool_news4 As ConfigDataItem = Nothing
    Public chart_tool_news5 As ConfigDataItem = Nothing
    Public class_tfex As ConfigDataItem = Nothing
    Public color As ConfigDataItem = Nothing
    Public detail_news As ConfigDataItem = Nothing
    Public font As ConfigDataItem = Nothing
    Public general As ConfigDataItem = Nothing
    Public standard_templates As ConfigDataItem = Nothing
    Public template As ConfigDataItem = Nothing

End Class
