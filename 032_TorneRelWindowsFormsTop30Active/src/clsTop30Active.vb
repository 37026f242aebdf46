''' <summary>
''' One row of the most-active reply (Cmd 0013). PChg holds the reply's number, or its text when
''' that is no number; the control shows "N/A" for such text.
''' </summary>
Public Class clsTop30Active
    Public Property Symbol As String
    Public Property Last As Double
    Public Property Chg As Double
    Private m_PChg As Object

    Public Property PChg As Object
        Get
            Return m_PChg
        End Get
        Set(ByVal value As Object)
            m_PChg = If(IsNumeric(value), CDbl(value), value)
        End Set
    End Property

    Public Property PMkt As Double
    Public Property Open As Double
    Public Property High As Double
    Public Property Low As Double
    Public Property Prev As Double
    Public Property Volume As Double
    Public Property Value As Double
    Public Property Ceiling As Double
    Public Property Floor As Double
    Public Property BoardLot As Integer
    Public Property AvgVal5 As Double
End Class

''' <summary>The rows of the last reply, in the order the service ranked them.</summary>
Public Class clsListOfTop30Active
    Public Property ListTop30Active As New List(Of clsTop30Active)
End Class
