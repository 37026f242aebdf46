' Declarations of PriceSETAdvance that its other parts use and none declared (as PriceFundAdvance
' declares them).

Partial Public Class PriceSETAdvance

    ''' <summary>Interval (ms) of the queue that hands real-time lines to the control, as UseQueue takes it.</summary>
    Public Enum QueueFlag
        PriceSetAdvance = 1
    End Enum

    Public Delegate Sub ClearBgWorkerCallBack()
    Public Delegate Sub InitialProfileHandler()
    Public Delegate Sub AddFavoritesColumnHandler(ByVal strName As String)
    Public Delegate Sub RemoveFavoritesColumnHandler(ByVal strName As String)

End Class
