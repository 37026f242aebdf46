''' <summary>
''' Holds the list of clsItem entries; it starts empty and the setter replaces it whole.
''' </summary>
Public Class clsListOfItems

  Private m_Items As New System.Collections.Generic.List(Of clsItem)

  Public Property Items() As List(Of clsItem)
 
    Get
      Items = m_Items
    End Get
    Set(ByVal value As List(Of clsItem))
      m_Items = value
    End Set
  End Property

End Class
