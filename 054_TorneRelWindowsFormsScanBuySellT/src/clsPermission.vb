''' <summary>
''' Holds scan preferences: a sort direction that defaults to PercentBuy, a display mode that
''' defaults to Unseen, and a default AvgVal5 kept as the text "10".
''' </summary>
Public Class clsPermission
    Private oDisplayAdvanceMode As enumPermission = enumPermission.Unseen
    Private oSortType As enumSortType = enumSortType.PercentBuy
    Private strDefaultAvgVal5 As String = CStr(10)

    Public Property SortType() As enumSortType
        Get
            Return oSortType
        End Get
        Set(ByVal Value As enumSortType)
            ' Each setter stores only when the value differs and raises nothing, so it works like
            ' a plain assignment.
            If Me.oSortType <> Value Then
                oSortType = Value
            End If
        End Set
    End Property

    Public Property DisplayAdvanceMode() As enumPermission
        Get
            Return oDisplayAdvanceMode
        End Get
        Set(ByVal Value As enumPermission)
            If Me.oDisplayAdvanceMode <> Value Then
                oDisplayAdvanceMode = Value
            End If
        End Set
    End Property

    Public Property DefaultAvgVal5() As String
        Get
            Return strDefaultAvgVal5
        End Get
        Set(ByVal Value As String)
            If Me.strDefaultAvgVal5 <> Value Then
                strDefaultAvgVal5 = Value
            End If
        End Set
    End Property
End Class
