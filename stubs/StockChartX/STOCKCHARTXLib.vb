' Stand-in for the enums of the StockChartX ActiveX type library (STOCKCHARTXLib), which can't be
' had: the names its callers use. The numbers are this stand-in's own.
Namespace STOCKCHARTXLib
    Public Enum SeriesType
        SERIES_TYPE_NULL
        scsLine
        scsLinePart
        scsLinePartWithLabel
        scsHistogram
        scsHistogramDown
        scsHistogramOutline
        scsHistogramOutlineDown
        scsHLC
        scsHLO
        scsCandle
        scsCandleDown
        scsBar
        scsVolume
        scsLabel
        scsDot
        scsCross
        scsFlow
        scsVelocity
        scsBuy
        scsSell
        scsBrokerBuy
        scsBrokerSell
        scsOK_Manual
        scsCancel_Manual
        scsTEXT
        SERIES_TYPE_BW_CANDLEGRAPH
        SERIES_TYPE_CLOSE_LINE
        SERIES_TYPE_VERTICAL_LINE
        SERIES_TYPE_TIC_GRAPH
        SERIES_TYPE_CANDLEGRAPH_WITH_WICK
        SERIES_TYPE_BREAK_STRONG_TREND
    End Enum

    Public Enum SERIE_DISPLAY_TYPES
        LTYPE_LINE
        LTYPE_FILLING
        Ltype_Histogram_2
        LTYPE_KANGAROO_WAVE
        LTYPE_DIGITAL_SQUARE_WAVE
        LTYPE_DIGITAL_DOT_WAVE
        LTYPE_DIGITAL_ARROW_WAVE
        LTYPE_DIGITAL_CIRCLE_WAVE
    End Enum

    Public Enum ObjectType
        scoSERIE
        OBJECT_TOOL
        OBJECT_EVENT
        STT_TOOL
        STT_ANOTATION
        stxAnnotationTextObject
        stxFreehandDrawingObject
    End Enum

    ''' <summary>Held by the shell as a field type only (069 clsStructure.vb).</summary>
    Public Enum PriceStyle
        psStandard
    End Enum
End Namespace
