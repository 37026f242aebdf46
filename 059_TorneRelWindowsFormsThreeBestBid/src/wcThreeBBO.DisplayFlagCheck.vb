Partial Public Class wcThreeBBO
    Inherits System.Windows.Forms.UserControl

    '*****************************************************************************
    'Tracer: 
    ' ---------- 
    ' | Header | 
    ' ---------- 
    '   Function Name   : CheckDisplayFlag  
    '   Param           : strRet-->ex:"1,2,3,4,5,6,7,8,9,10,11,12,13,14"/""
    '   Return          : 1. If Length less equal than 0, then return "" 
    '                     2. If any vaule equal "", remove 
    '*****************************************************************************
    Public Function CheckDisplayFlag(ByVal strRet As String) As String
        Dim strTemp As String()

        'Check para 
        If strRet Is Nothing Then : strRet = "" : End If
        strRet = strRet.Trim()

        'Filter blank 
        If strRet <> "" Then
            ' Split keeps empty pieces, e.g. "1,,2 ," becomes "1", "", "2 ", ""; the loop drops
            ' blanks, giving "1,2".
            strTemp = Split(strRet, ",", -1, CompareMethod.Text)
            strRet = ""
            For intX As Integer = 0 To UBound(strTemp)
                If strTemp(intX).Trim() <> "" Then
                    ' A comma goes only before the second and later kept entries, so the result
                    ' never starts or ends with one.
                    If strRet <> "" Then : strRet &= "," : End If
                    strRet &= strTemp(intX).Trim()
                End If
            Next intX
        End If

        'Return 
        strRet = strRet.Trim()
        Return strRet
    End Function

End Class
