''' <summary>
''' Helpers of the control's own text. ConvertString turns an option name as the host keys it
''' ("MARKET", "INDUSTRY", "SECTOR") into the caption of the first header cell ("Market").
''' </summary>
Module mdlFunctions

    Function ConvertString(ByVal strValue As String) As String
        Return StrConv(strValue, VbStrConv.ProperCase)
    End Function

End Module
