''' <summary>
''' Holds the foreign symbols in three groups. GetNameSymbol chooses the group by a numeric type.
''' </summary>
Public Class clsFOREIGN

    ''' <summary>
    ''' กลุ่มตลาดเงิน
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ForeignExchange As New List(Of clsSymbolForeign)

    ''' <summary>
    ''' กลุ่มดัชนี
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ForeignIndex As New List(Of clsSymbolForeign)

    ''' <summary>
    ''' กลุ่มสินค้าโภคภัณฑ์
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ForeignComodities As New List(Of clsSymbolForeign)


    ''' <summary>
    ''' ชื่อหลักทรัพย์
    ''' </summary>
    ''' <param name="Type"></param>
    ''' <param name="text"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNameSymbol(Type As Integer, text As String)
        ' Type 0 searches ForeignExchange, 1 searches ForeignIndex and 2 searches
        ' ForeignComodities. The first entry whose FullName equals text gives the Symbol. An
        ' unknown Type, no match or any exception returns an empty string.
        Try

            If Type = 0 Then
                For Each Detail In Me.ForeignExchange
                    If Detail.FullName = text Then
                        Return Detail.Symbol
                    End If
                Next
                Return ""
            ElseIf Type = 1 Then
                For Each Detail In Me.ForeignIndex
                    If Detail.FullName = text Then
                        Return Detail.Symbol
                    End If
                Next
                Return ""
            ElseIf Type = 2 Then
                For Each Detail In Me.ForeignComodities
                    If Detail.FullName = text Then
                        Return Detail.Symbol
                    End If
                Next
                Return ""
            End If

        Catch ex As Exception

        End Try

        Return ""
    End Function

End Class

''' <summary>The lists of GetNameSymbol's Type: 0 foreign exchange, 1 foreign indices, 2 commodities.</summary>
Public Enum intForeignType
    Exchange = 0
    Index = 1
    Comodities = 2
End Enum
